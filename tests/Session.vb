Imports System.IO
Imports System.Reflection
Imports System.Threading

' Runs a real Form1 on a thread of its own, as the program runs it (Application.Run), in a new
' temporary working directory, and answers its message boxes (keeping their texts) and dialogs as a
' user would. Actions go through Ui to the window's thread; plain reads of a control's state don't.
Friend Class Session
    Implements IDisposable

    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pml-" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly Messages As New List(Of String)
    Friend Form As Form1
    ' Answers a dialog that is not a message box; called until the dialog closes.
    Friend AnswerDialog As Action(Of Form)
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly window As Thread

    Sub New()
        Control.CheckForIllegalCrossThreadCalls = False
        Directory.CreateDirectory(Folder)
        Directory.SetCurrentDirectory(Folder)
        Dim shown As New ManualResetEvent(False)
        window = New Thread(Sub()
                                Using timer As New Windows.Forms.Timer With {.Interval = 50}
                                    AddHandler timer.Tick, AddressOf Answer
                                    timer.Start()
                                    Form = New Form1()
                                    AddHandler Form.Shown, Sub() shown.Set()
                                    Application.Run(Form)
                                End Using
                            End Sub)
        window.IsBackground = True
        window.SetApartmentState(ApartmentState.STA)
        window.Start()
        shown.WaitOne(TimeSpan.FromSeconds(60))
    End Sub

    Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Sub Ui(a As Action)
        Form.Invoke(a)
    End Sub

    Sub Click(b As Button)
        Ui(Sub() b.PerformClick())
    End Sub

    ' Opens another Form1 beside the first, as the next start would.
    Function Open() As Form1
        Return Ui(Function()
                      Dim f As New Form1()
                      f.Show()
                      Return f
                  End Function)
    End Function

    ' Writes a file of the temporary folder, its lines ending in CR LF as on Windows.
    Function Write(name As String, ParamArray lines As String()) As String
        Dim p = Path.Combine(Folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, String.Join(vbCrLf, lines) & vbCrLf)
        Return p
    End Function

    ' A log of many lines, long enough to pause or quit its search: the program takes 7 ms a line.
    Function LongLog() As String
        Return Write("long.log", Enumerable.Range(1, 400).Select(Function(n) "line " & n & If(n Mod 100 = 0, " error", "")).ToArray())
    End Function

    Sub Fill(input As String, search As String, output As String, Optional isDir As Boolean = False)
        Ui(Sub()
               Form.txtInputFile.Text = input
               Form.txtSearchText.Text = search
               Form.txtOutputFile.Text = output
               Form.chkIsDir.Checked = isDir
           End Sub)
    End Sub

    ' Waits until done() holds, or the limit passes.
    Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 120) As Boolean
        Dim limit = Date.Now.AddSeconds(seconds)
        While Not done()
            If Date.Now > limit Then Return False
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ' The search thread; Nothing once a search has ended.
    Function Search() As Thread
        Return CType(GetType(Form1).GetField("t", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), Thread)
    End Function

    ' Clicks Go and waits for the search to be under way.
    Function Go(Optional status As String = "Reading ") As Boolean
        Click(Form.btnGo)
        Return WaitFor(Function() Form.StatusBar1.Text.StartsWith(status))
    End Function

    Function Finished() As Boolean
        Return WaitFor(Function() Messages.Contains("Finished Searching Files.") AndAlso Search() Is Nothing)
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is Form1 OrElse Not f.Visible Then Continue For
            If f.GetType().Name <> "MessageBoxForm" Then
                AnswerDialog(f)
            ElseIf answered.Add(f) Then
                SyncLock Messages
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                End SyncLock
                f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Ui(Sub() Form.Close())
        window.Join(TimeSpan.FromSeconds(60))
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Folder, True)
    End Sub
End Class
