Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' One test a job of ../shared/JOBS.md, through a real Form1.
Public Class JobTests

    <Fact>
    Sub StartOpensTheWindowWithItsIconAndBoxes()
        Using s As New Session()
            Assert.Equal("Parse My Log...", s.Form.Text)
            Assert.NotNull(s.Form.Icon)
            Assert.True(s.Form.txtInputFile.Visible AndAlso s.Form.txtSearchText.Visible AndAlso s.Form.txtOutputFile.Visible)
        End Using
    End Sub

    <Fact>
    Sub SearchFileWritesNumberedMatchingLines()
        Using s As New Session()
            Dim input = s.Write("app.log", "start", "ERROR one", "fine", "an Error two")
            s.Fill(input, "error", "out.txt")
            s.Form.chkIsDir.Checked = False
            s.Form.btnGo.PerformClick()
            Assert.True(s.WaitFor(Function() s.Form.StatusBar1.Text.StartsWith("Reading Line ")))
            Assert.True(s.Finished())
            Assert.Equal("2" & vbTab & "error one" & vbCrLf & "4" & vbTab & "an error two" & vbCrLf, File.ReadAllText("out.txt"))
        End Using
    End Sub
End Class
