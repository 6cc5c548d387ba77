Imports System.IO
Imports System.Threading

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
    Sub SearchFileWritesNumberedMatchingLinesLowerCased()
        Using s As New Session()
            s.Fill(s.Write("app.log", "start", "ERROR one", "fine", "an Error two"), "error", "out.txt")
            ' As under a debugger, a control may change only on the window's thread.
            Control.CheckForIllegalCrossThreadCalls = True
            ' Go clicks btnGo and waits up to 120 seconds for the status bar to begin with this
            ' prefix, which only the line-by-line file search shows.
            Assert.True(s.Go("Reading Line "))
            ' The exact moment of this read isn't fixed, so the pattern accepts any current line
            ' from 1 to 5 against the shown total of 5, followed by a tab and a whole-number
            ' percentage.
            Assert.Matches("^Reading Line [1-5] of 5" & vbTab & "\d+ % complete$", s.Form.StatusBar1.Text)
            ' Waiting for the bar to reach 80 while the cross-thread check is on means any
            ' progress update made off the window's thread would have thrown before this point.
            Assert.True(s.WaitFor(Function() s.Form.ProgressBar1.Value >= 80))
            ' Mono's message box, shown by the search's thread, would disable the window itself.
            Control.CheckForIllegalCrossThreadCalls = False
            ' Finished waits for the "Finished Searching Files." box and for the form's private
            ' search-thread field to go back to Nothing.
            Assert.True(s.Finished())
            Assert.Equal("2" & vbTab & "error one" & vbCrLf & "4" & vbTab & "an error two" & vbCrLf, File.ReadAllText("out.txt"))
            Assert.Equal("", s.Form.StatusBar1.Text)
            ' Lines that end in LF alone.
            File.WriteAllText("unix.log", "start" & vbLf & "an Error" & vbLf)
            ' The same out.txt is reused, so the check below also shows that the earlier content
            ' is replaced rather than appended to.
            s.Fill("unix.log", "error", "out.txt")
            ' Without this, Finished would see the first run's "Finished" message and return
            ' before the second search ends.
            s.Messages.Clear()
            Assert.True(s.Go())
            Assert.True(s.Finished())
            ' The output uses CR LF even when the input lines end in LF alone.
            Assert.Equal("2" & vbTab & "an error" & vbCrLf, File.ReadAllText("out.txt"))
        End Using
    End Sub

    <Fact>
    Sub SearchFolderListsAndCopiesMatchingFilesOfTheFolderOnly()
        Using s As New Session()
            s.Write("logs/a.log", "one", "Error here")
            s.Write("logs/b.log", "nothing")
            s.Write("logs/d.log", "eRRor")
            s.Write("logs/sub/c.log", "error too")
            ' With isDir set, "ERROR" is matched in any case: a.log and d.log match, b.log
            ' doesn't, and c.log sits in a subfolder that shouldn't be read.
            s.Fill(Path.Combine(s.Folder, "logs"), "ERROR", "found.txt", True)
            Assert.True(s.Go("Reading File "))
            Assert.True(s.Finished())
            ' found.txt lists the matching files. They are compared by name and sorted, so the
            ' order of the listing doesn't matter.
            Assert.Equal({"a.log", "d.log"}, File.ReadAllLines("found.txt").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            ' The copies go to PML_Found_Files under the working directory, which Session set to
            ' its temporary folder.
            Assert.Equal({"a.log", "d.log"}, Directory.GetFiles("PML_Found_Files").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            Assert.Equal(File.ReadAllText(Path.Combine(s.Folder, "logs/a.log")), File.ReadAllText("PML_Found_Files/a.log"))
        End Using
    End Sub

    <Fact>
    Sub GoChecksEachBoxAndTheInputPath()
        Using s As New Session()
            Dim input = s.Write("app.log", "error")
            ' Each case gives the three box texts, the isDir flag, the start of the expected
            ' message and the control that should take focus. The two path cases use StartsWith
            ' because the path follows the text.
            Dim cases = {
                ({"", "error", "out.txt"}, False, "Please enter a filename for Input File.", s.Form.txtInputFile),
                ({input, "", "out.txt"}, False, "Please enter Search Text.", s.Form.txtSearchText),
                ({input, "error", ""}, False, "Please enter a filename for Output File.", s.Form.txtOutputFile),
                ({input & ".missing", "error", "out.txt"}, False, "Cannot find the input file, ", s.Form.txtInputFile),
                ({s.Folder & "/missing", "error", "out.txt"}, True, "Cannot find the input directory, ", s.Form.txtInputFile)}
            For Each c In cases
                s.Messages.Clear()
                s.Fill(c.Item1(0), c.Item1(1), c.Item1(2), c.Item2)
                s.Click(s.Form.btnGo)
                ' Session's timer closes each box and keeps its text, so exactly one message shows
                ' that checking stops at the first failing rule.
                Assert.True(s.WaitFor(Function() s.Messages.Count = 1))
                Assert.StartsWith(c.Item3, s.Messages(0))
                Assert.Same(c.Item4, s.Form.ActiveControl)
                ' The form's thread field holds a thread that was never started, so a refused Go
                ' starts no search.
                Assert.Equal(Threading.ThreadState.Unstarted, s.Search().ThreadState)
                Assert.False(s.Form.btnQuit.Visible)
            Next
            Assert.False(File.Exists("out.txt"))
        End Using
    End Sub

    <Fact>
    Sub PauseHoldsTheSearchAndResumeRunsItToItsEnd()
        Using s As New Session()
            ' LongLog has 400 lines with every hundredth one ending in " error", so four lines
            ' match, and at 7 ms a line the search lasts long enough to pause.
            s.Fill(s.LongLog(), "error", "out.txt")
            Assert.True(s.Go())
            s.Click(s.Form.btnPause)
            Assert.Equal("Resume", s.Form.btnPause.Text)
            Thread.Sleep(1000)
            ' Two reads a second apart that agree show the search is held rather than still
            ' advancing.
            Dim held = s.Form.StatusBar1.Text
            Thread.Sleep(1000)
            Assert.Equal(held, s.Form.StatusBar1.Text)
            s.Click(s.Form.btnPause)
            Assert.Equal("Pause", s.Form.btnPause.Text)
            Assert.True(s.Finished())
            Assert.Equal(4, File.ReadAllLines("out.txt").Length)
        End Using
    End Sub

    <Fact>
    Sub QuitEndsTheSearchThatGoRefusesToRunBesideEvenPaused()
        Using s As New Session()
            s.Fill(s.LongLog(), "error", "out.txt")
            ' The search is quit once after being resumed and once while still paused.
            For Each resumed In {True, False}
                s.Messages.Clear()
                Assert.True(s.Go())
                Dim search = s.Search()
                s.Click(s.Form.btnPause)
                s.Click(s.Form.btnGo)
                Assert.True(s.WaitFor(Function() s.Messages.Contains("Please Quit the current search before starting a new one.")))
                ' A refused Go leaves the running search's thread in place rather than replacing
                ' it.
                Assert.Same(search, s.Search())
                If resumed Then s.Click(s.Form.btnPause)
                s.Click(s.Form.btnQuit)
                Assert.True(s.WaitFor(Function() Not search.IsAlive))
                ' Read on the window's thread, after any update that the search left waiting there.
                Assert.Equal("", s.Ui(Function() s.Form.StatusBar1.Text))
                Assert.False(s.Form.btnQuit.Visible)
            Next
            ' Neither quit search leaves an output file.
            Assert.False(File.Exists("out.txt"))
            ' A fresh search after the two quits runs to its end, so Quit cleared whatever Go
            ' checks for a running search.
            s.Fill(s.Write("short.log", "an error"), "error", "out.txt")
            Assert.True(s.Go())
            Assert.True(s.Finished())
            Assert.Equal("1" & vbTab & "an error" & vbCrLf, File.ReadAllText("out.txt"))
        End Using
    End Sub

    <Fact>
    Sub ExitOrTheCloseButtonEndsAPausedSearchAndClosesTheWindow()
        For Each exitButton In {True, False}
            Using s As New Session()
                s.Fill(s.LongLog(), "error", "out.txt")
                Assert.True(s.Go())
                Dim search = s.Search()
                s.Click(s.Form.btnPause)
                ' The close button is modelled by Form.Close on the window's thread. Both paths
                ' must end the paused search and dispose the form.
                If exitButton Then s.Click(s.Form.btnExit) Else s.Ui(Sub() s.Form.Close())
                Assert.True(s.WaitFor(Function() Not search.IsAlive))
                Assert.True(s.Form.IsDisposed)
                Assert.False(File.Exists("out.txt"))
            End Using
        Next
    End Sub

    <Fact>
    Sub TheNextStartFillsTheBoxesWithTheLastSearch()
        Using s As New Session()
            s.Write("logs/a.log", "error")
            s.Fill(Path.Combine(s.Folder, "logs"), "Error", Path.Combine(s.Folder, "found.txt"), True)
            Assert.True(s.Go())
            Assert.True(s.Finished())
            ' The second Form1 starts as a new run of the program would, filling its boxes from
            ' the values the finished search left behind.
            Dim again = s.Open()
            ' In folder mode the input path comes back with a backslash appended.
            Assert.Equal(Path.Combine(s.Folder, "logs") & "\", again.txtInputFile.Text)
            Assert.Equal("Error", again.txtSearchText.Text)
            Assert.Equal(Path.Combine(s.Folder, "found.txt"), again.txtOutputFile.Text)
            Assert.True(again.chkIsDir.Checked)
        End Using
    End Sub

    <Fact>
    Sub BrowsePutsTheChosenPathInTheInputBox()
        Using s As New Session()
            Dim file = s.Write("app.log", "error")
            ' Session's timer calls this for each visible form that is neither a Form1 nor a
            ' message box. It types the path into the dialog's editable combo box and clicks Open.
            s.AnswerDialog = Sub(dialog)
                                 dialog.Controls.OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                 dialog.Controls.OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                             End Sub
            ' isDir is checked first, so choosing a file visibly unchecks it.
            s.Fill("", "", "", True)
            ' Mono's file dialog would start in its last folder, which may hang on a pipe in /tmp.
            s.Form.OpenFileDialog1.InitialDirectory = s.Folder
            s.Click(s.Form.btnBrowseFile)
            Assert.Equal(file, s.Form.txtInputFile.Text)
            Assert.False(s.Form.chkIsDir.Checked)
            s.AnswerDialog = Sub(dialog)
                                 s.Form.FolderBrowserDialog1.SelectedPath = s.Folder
                                 dialog.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                             End Sub
            s.Click(s.Form.btnBrowseFolder)
            Assert.Equal(s.Folder, s.Form.txtInputFile.Text)
            Assert.True(s.Form.chkIsDir.Checked)
        End Using
    End Sub

    <Fact>
    Sub AnUnhandledExceptionIsAppendedToTheErrorLog()
        Using s As New Session()
            s.Fill("", "", "")
            s.Click(s.Form.btnGo)
            ' The handler that Go registered with the application domain, as the runtime calls it.
            Dim handlers = CType(GetType(AppDomain).GetField("UnhandledException", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), UnhandledExceptionEventHandler)
            ' Single fails if this form's handler was added more than once, or not at all.
            Dim handler = handlers.GetInvocationList().Single(Function(h) h.Target Is s.Form)
            handler.DynamicInvoke(AppDomain.CurrentDomain, New UnhandledExceptionEventArgs(New IOException("first fault"), True))
            ' Two calls show that a second fault is appended after the first, not written over it.
            handler.DynamicInvoke(AppDomain.CurrentDomain, New UnhandledExceptionEventArgs(New IOException("second fault"), True))
            Dim log = File.ReadAllText("ParseMyLog.ERR")
            ' Each entry is a heading line that ends in a digit and a colon, followed by the
            ' exception type and message.
            Assert.Matches("^\S.*\d:\r?\nSystem.IO.IOException: first fault(\r?\n)+\S.*\d:\r?\nSystem.IO.IOException: second fault", log)
        End Using
    End Sub
End Class
