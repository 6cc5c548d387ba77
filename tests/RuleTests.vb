Imports System.IO
Imports Microsoft.Win32

' The rules that the jobs rest on, where a fault would hide.
Public Class RuleTests

    <Fact>
    Sub APathEndingInABackslashIsSearchedAsAFolderAndAnEmptyFolderWritesNoOutput()
        Using s As New Session()
            Directory.CreateDirectory(Path.Combine(s.Folder, "empty"))
            s.Fill(Path.Combine(s.Folder, "empty") & "\", "error", "found.txt")
            s.Click(s.Form.btnGo)
            Assert.True(s.Finished())
            Assert.True(s.Form.chkIsDir.Checked)
            Assert.False(File.Exists("found.txt"))
            Assert.False(Directory.Exists("PML_Found_Files"))
        End Using
    End Sub

    <Fact>
    Sub AFileWithoutAMatchGivesAnEmptyOutputFile()
        Using s As New Session()
            s.Fill(s.Write("app.log", "start", "fine"), "error", "out.txt")
            Assert.True(s.Go())
            Assert.True(s.Finished())
            Assert.Equal("", File.ReadAllText("out.txt"))
        End Using
    End Sub

    <Fact>
    Sub TheFirstStartLeavesTheBoxesEmpty()
        ' The key as the program names it, so that Mono's registry drops the one the program reads.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\\ParseMyLog", False)
        Using s As New Session()
            Assert.Equal("", s.Form.txtInputFile.Text & s.Form.txtSearchText.Text & s.Form.txtOutputFile.Text)
            Assert.False(s.Form.chkIsDir.Checked)
            Assert.NotNull(Registry.CurrentUser.OpenSubKey("SOFTWARE\\ParseMyLog"))
        End Using
    End Sub
End Class
