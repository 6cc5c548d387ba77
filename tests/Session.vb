Imports System.IO
Imports System.Reflection
Imports System.Threading

' Runs a real Form1, shown as the program shows it, in a new temporary working directory, and
' answers its message boxes (keeping their texts) and dialogs as a user would.
Friend Class Session
    Implements IDisposable

    Friend ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pml-" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly Messages As New List(Of String)
    Friend ReadOnly Form As Form1
    ' Answers the next dialog that is not a message box.
    Friend AnswerDialog As Action(Of Form)
    Private ReadOnly answered As New HashSet(Of Form)
    Private ReadOnly timer As New Windows.Forms.Timer With {.Interval = 50}

    Sub New()
        Directory.CreateDirectory(Folder)
        Directory.SetCurrentDirectory(Folder)
        AddHandler timer.Tick, AddressOf Answer
        timer.Start()
        Form = Open()
    End Sub

    Function Open() As Form1
        Dim f As New Form1()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' Writes a file of the temporary folder, its lines ending in CR LF as on Windows.
    Function Write(name As String, ParamArray lines As String()) As String
        Dim p = Path.Combine(Folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(p))
        File.WriteAllText(p, String.Join(vbCrLf, lines) & vbCrLf)
        Return p
    End Function

    Sub Fill(input As String, search As String, output As String)
        Form.txtInputFile.Text = input
        Form.txtSearchText.Text = search
        Form.txtOutputFile.Text = output
    End Sub

    ' Pumps the window's messages until done() holds, or the limit passes.
    Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 120) As Boolean
        Dim limit = Date.Now.AddSeconds(seconds)
        While Not done()
            If Date.Now > limit Then Return False
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function

    Function Finished() As Boolean
        Return WaitFor(Function() Messages.Contains("Finished Searching Files.")) AndAlso
            WaitFor(Function() Application.OpenForms.Cast(Of Form).All(Function(f) TypeOf f Is Form1))
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is Form1 OrElse Not f.Visible OrElse Not answered.Add(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                SyncLock Messages
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                End SyncLock
                f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
            Else
                AnswerDialog(f)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form1 In Application.OpenForms.OfType(Of Form1).ToList()
            f.Close()
        Next
        timer.Dispose()
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Folder, True)
    End Sub
End Class
