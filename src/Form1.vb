Imports System
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Public Class Form1

    Private t As Thread

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Application.EnableVisualStyles()

    End Sub

    ''' <summary>
    ''' Each unhandled exception is appended with a timestamp to ParseMyLog.ERR in the working
    ''' directory. The file is created on first use.
    ''' </summary>
    Private Sub UnhandledException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        If File.Exists("ParseMyLog.ERR") Then
            Dim fs As New FileStream("ParseMyLog.ERR", FileMode.Append, FileAccess.Write)
            Dim s As New StreamWriter(fs)
            s.WriteLine(Now() + ":" + vbCrLf + e.ExceptionObject.ToString + vbCrLf + vbCrLf)
            s.Close()
        Else
            Dim fs As New FileStream("ParseMyLog.ERR", FileMode.Create)
            Dim s As New StreamWriter(fs)
            s.WriteLine(Now() + ":" + vbCrLf + e.ExceptionObject.ToString + vbCrLf + vbCrLf)
            s.Close()
        End If
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click

        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Me.UnhandledException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf Me.UnhandledException

        ' Only one search runs at a time. A paused search is still alive and blocks a new one.
        If Not t Is Nothing AndAlso t.IsAlive Then
            MsgBox("Please Quit the current search before starting a new one.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The thread is created before validation. If a check fails it is never started, so
        ' IsAlive stays False and the next click replaces it.
        t = New Thread(New ThreadStart(AddressOf Search))

        ' set the isDir checkbox if the input file string ends in a "\"
        If txtInputFile.Text.EndsWith("\") Then
            chkIsDir.Checked = True
        End If

        ' Make sure we have an input file specification
        If txtInputFile.Text = "" Then
            Me.Hide()
            MsgBox("Please enter a filename for Input File.", MsgBoxStyle.Exclamation)
            Me.Show()
            txtInputFile.Focus()
            Exit Sub
        End If

        ' Make sure we have Search text
        If txtSearchText.Text = "" Then
            Me.Hide()
            MsgBox("Please enter Search Text.", MsgBoxStyle.Exclamation)
            Me.Show()
            txtSearchText.Focus()
            Exit Sub
        End If

        ' Make sure we have an output file specified
        If txtOutputFile.Text = "" Then
            Me.Hide()
            MsgBox("Please enter a filename for Output File.", MsgBoxStyle.Exclamation)
            Me.Show()
            txtOutputFile.Focus()
            Exit Sub
        End If

        ' Now...  Is the check box CHECKED or not?
        If chkIsDir.Checked <> True Then

            ' Make sure that we are not trying to take data out of a DIR 
            ' without having the checkbox checked
            If txtInputFile.Text.EndsWith("\") Then
                Me.Hide()
                MsgBox("You have NOT selected the Input Is Directory option." + vbCrLf + _
                        "Please remove the backslash from the end of the Input path.", MsgBoxStyle.Exclamation)
                Me.Show()
                txtInputFile.Focus()
                Exit Sub
            End If


            ' Make sure the input file exists
            If File.Exists(txtInputFile.Text) = False Then
                Me.Hide()
                MsgBox("Cannot find the input file, " & Chr(34) + txtInputFile.Text + Chr(34) + "." + vbCrLf + _
                       "Please check the spelling of the file path", MsgBoxStyle.Exclamation)
                Me.Show()
                txtInputFile.Focus()
                Exit Sub
            End If

        Else

            ' Make sure the end of the input string ENDS with a "\"
            If txtInputFile.Text.EndsWith("\") = False Then txtInputFile.Text &= "\"

            ' Make sure that the directory exists
            If Directory.Exists(txtInputFile.Text) = False Then
                Me.Hide()
                MsgBox("Cannot find the input directory, " & Chr(34) + txtInputFile.Text + Chr(34) + "." + vbCrLf + _
                       "Please check the spelling of the directory path", MsgBoxStyle.Exclamation)
                Me.Show()
                txtInputFile.Focus()
                Exit Sub
            End If

        End If

        btnPause.Visible = True
        btnQuit.Visible = True
        StatusBar1.Visible = True
        ProgressBar1.Visible = True
        t.Start()

    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub Search()

        Dim i As Integer
        Dim aprog As Double
        Dim Readstr As String
        Dim FilePath As Object

#Region "Registry Stuff"
        Dim reg As RegistryKey
        ' Get Registry Key
        reg = Registry.CurrentUser.OpenSubKey("SOFTWARE\\ParseMyLog", True)
        reg.SetValue("Input", txtInputFile.Text)
        reg.SetValue("SearchString", txtSearchText.Text)
        reg.SetValue("Output", txtOutputFile.Text)
#End Region

        Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Visible = True))
        Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Value = 0))
        Dim SinglLine As String = Nothing
        Dim OutStr As String = Nothing
        Dim inpPerc As Double = 0
        Dim InputCount As Object
        ' Toggle between file and dir
        If chkIsDir.Checked <> True Then ' File

            reg.SetValue("IsDir", 0)
            reg.Close()

            Dim fsI As New FileStream(txtInputFile.Text, FileMode.Open, FileAccess.Read)
            Dim sI As New StreamReader(fsI)

            ' read entire input file
            sI.BaseStream.Seek(0, SeekOrigin.Begin)
            Readstr = sI.ReadToEnd()
            sI.Close()

            ' split into seperate lines
            Dim FileLines As String() = Readstr.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None)

            ' search each line for search string
            ' If exists copy to new  variable
            InputCount = FileLines.Length
            ' Each line adds an equal share of 100 percent. For example, 400 lines add 0.25 each.
            inpPerc = 100 / InputCount
            For i = 0 To InputCount - 1

                ' The percentage shown is the total before this line's share is added.
                Me.Invoke(New MethodInvoker(Sub() StatusBar1.Text = "Reading Line " & i + 1 & " of " & InputCount & vbTab & CInt(aprog) & " % complete"))
                aprog = aprog + inpPerc
                Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Value = CInt(aprog)))
                ' The 7 ms pause applies to every line, so 1000 lines add about 7 seconds.
                Thread.Sleep(7)

                SinglLine = FileLines(i).ToLower
                ' Both sides are lower-cased, so matching ignores case, and the matched line is
                ' written out lower-cased.
                If SinglLine.IndexOf(txtSearchText.Text.ToLower) >= 0 Then
                    If SinglLine.StartsWith(vbLf) Then SinglLine = SinglLine.Remove(0, 1)
                    ' Output format is the 1-based line number, a tab, then the line. With no
                    ' match OutStr stays Nothing and the output file is created empty.
                    OutStr = OutStr + CStr(i + 1) + vbTab + SinglLine + vbCrLf
                End If

            Next


            ' write output from variable to output file
            Dim fsO As New FileStream(txtOutputFile.Text, FileMode.Create)
            Dim sO As New StreamWriter(fsO)
            sO.Write(OutStr)
            sO.Close()

            Thread.Sleep(1000)

            Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Visible = False))

        Else ' Directory

            reg.SetValue("IsDir", 1)
            reg.Close()

            ' Make sure the end of the input string ENDS with a "\"
            If txtInputFile.Text.EndsWith("\") = False Then Me.Invoke(New MethodInvoker(Sub() txtInputFile.Text &= "\"))

            ' Get the files located in the users directory in to a string array
            Dim strfiles As String() = Directory.GetFiles(txtInputFile.Text)
            ' GetFiles lists only the folder's own files, not those in subfolders.
            InputCount = strfiles.Length
            ' An empty folder makes this Infinity, but the loop below then never runs, so the
            ' output file is not written.
            inpPerc = 100 / InputCount
            For Each FilePath In strfiles
                i = i + 1
                Me.Invoke(New MethodInvoker(Sub() StatusBar1.Text = "Reading File " & i & " of " & InputCount & vbTab & CInt(aprog) & " % complete"))
                aprog = aprog + inpPerc
                Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Value = CInt(aprog)))

                Dim fs1 As New FileStream(FilePath, FileMode.Open, FileAccess.Read)
                Dim tr1 As New StreamReader(fs1)
                tr1.BaseStream.Seek(0, SeekOrigin.Begin)
                Thread.Sleep(7)
                Readstr = tr1.ReadToEnd() ' output the data 
                If Readstr.ToLower.IndexOf(txtSearchText.Text.ToLower) >= 0 Then
                    ' search for string in currently open file
                    OutStr &= FilePath & vbCrLf
                    ' The copy keeps only the file name, the text after the last backslash.
                    Dim PathParts As String() = FilePath.split("\")
                    Dim FoundFile As String = PathParts(PathParts.Length - 1)
                    ' PML_Found_Files is relative to the working directory. A copy with the same
                    ' name overwrites an earlier one.
                    If Directory.Exists("PML_Found_Files") Then
                        File.Copy(FilePath, "PML_Found_Files\" & FoundFile, True)
                    Else
                        Directory.CreateDirectory("PML_Found_Files")
                        File.Copy(FilePath, "PML_Found_Files\" & FoundFile, True)
                    End If

                End If

                tr1.Close()
                ' The whole output file is rewritten after every file, so matches found so far are
                ' kept if the search is quit midway.
                Dim fsO As New FileStream(txtOutputFile.Text, FileMode.Create)
                Dim sO As New StreamWriter(fsO)
                sO.Write(OutStr)
                sO.Close()

            Next

            ' This forces the bar to full, whatever the rounding of the accumulated shares.
            Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Value = 100))
            Thread.Sleep(2000)

        End If
        Me.Invoke(New MethodInvoker(Sub() ProgressBar1.Visible = False))
        Me.Invoke(New MethodInvoker(Sub() btnPause.Visible = False))
        Me.Invoke(New MethodInvoker(Sub() btnQuit.Visible = False))

        Me.Invoke(New MethodInvoker(Sub() StatusBar1.Text = ""))
        MsgBox("Finished Searching Files.", MsgBoxStyle.Information)
        ' Clearing t lets the next Go click start a new search.
        t = Nothing

    End Sub
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If Not t Is Nothing Then
            ' A suspended thread is resumed before Abort, because aborting a suspended thread
            ' throws ThreadStateException.
            If (t.ThreadState And (ThreadState.Suspended Or ThreadState.SuspendRequested)) <> 0 Then
                t.Resume()
                Thread.Sleep(500)
            End If
            t.Abort()
            Thread.Sleep(500)
        End If
        t = Nothing
        Me.Close()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim reg As RegistryKey

        ' CreateSubKey opens the key if it already exists, so on first run every value below is
        ' missing and the boxes stay empty.
        Registry.CurrentUser.CreateSubKey("SOFTWARE\\ParseMyLog").Close()

        ' Get Registry Key
        reg = Registry.CurrentUser.OpenSubKey("SOFTWARE\\ParseMyLog", True)

        txtInputFile.Text = CStr(reg.GetValue("Input"))
        txtSearchText.Text = CStr(reg.GetValue("SearchString"))
        txtOutputFile.Text = CStr(reg.GetValue("Output"))

        ' Search stores IsDir as 0 or 1. A missing value leaves the box unchecked.
        If reg.GetValue("IsDir") = 1 Then chkIsDir.Checked = True
        reg.Close()

    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing the window ends a running or paused search, as Exit does, so that it neither
        ' keeps the program alive nor reaches the window once it is gone.
        If Not t Is Nothing AndAlso t.IsAlive Then
            If (t.ThreadState And (ThreadState.Suspended Or ThreadState.SuspendRequested)) <> 0 Then t.Resume()
            t.Abort()
        End If
    End Sub

    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click

        If btnPause.Text = "Pause" Then
            ' This guards against suspending an already suspended thread.
            If t.ThreadState = ThreadState.Suspended Then Exit Sub
            t.Suspend()
            btnPause.Text = "Resume"
        Else
            t.Resume()
            btnPause.Text = "Pause"
        End If

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Same rule as Exit: resume a paused search before aborting it.
        If (t.ThreadState And (ThreadState.Suspended Or ThreadState.SuspendRequested)) <> 0 Then
            t.Resume()
            Thread.Sleep(750)
        End If
        t.Abort()
        Thread.Sleep(500)
        ProgressBar1.Visible = False
        ' Queued, so that it follows a status update that the search left waiting for this thread.
        Me.BeginInvoke(New MethodInvoker(Sub() StatusBar1.Text = ""))
        btnPause.Text = "Pause"
        btnPause.Visible = False
        btnQuit.Visible = False
        t = Nothing
    End Sub

    Private Sub btnBrowseFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseFolder.Click
        ' Browse for folder
        ' Set input text to directory selected
        ' Set isDir property to True
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' SelectedPath has no trailing backslash. Go adds one when the directory box is
            ' checked.
            txtInputFile.Text = FolderBrowserDialog1.SelectedPath
            chkIsDir.Checked = True
        End If
    End Sub

    Private Sub btnBrowseFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowseFile.Click
        ' Browse for file
        ' Set input text to file selected
        ' Set isDir property to False
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            txtInputFile.Text = OpenFileDialog1.FileName
            chkIsDir.Checked = False
        End If
    End Sub
End Class
