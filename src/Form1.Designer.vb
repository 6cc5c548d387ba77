Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents grpInputFile As System.Windows.Forms.GroupBox
    Friend WithEvents txtInputFile As System.Windows.Forms.TextBox
    Friend WithEvents grpSearchText As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents txtSearchText As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFile As System.Windows.Forms.Button
    Friend WithEvents grpOutputFile As System.Windows.Forms.GroupBox
    Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents chkIsDir As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.grpInputFile = New System.Windows.Forms.GroupBox()
        Me.btnBrowseFile = New System.Windows.Forms.Button()
        Me.txtInputFile = New System.Windows.Forms.TextBox()
        Me.btnBrowseFolder = New System.Windows.Forms.Button()
        Me.chkIsDir = New System.Windows.Forms.CheckBox()
        Me.grpSearchText = New System.Windows.Forms.GroupBox()
        Me.txtSearchText = New System.Windows.Forms.TextBox()
        Me.grpOutputFile = New System.Windows.Forms.GroupBox()
        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnPause = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.grpInputFile.SuspendLayout()
        Me.grpSearchText.SuspendLayout()
        Me.grpOutputFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpInputFile
        '
        Me.grpInputFile.Controls.Add(Me.btnBrowseFile)
        Me.grpInputFile.Controls.Add(Me.txtInputFile)
        Me.grpInputFile.Controls.Add(Me.btnBrowseFolder)
        Me.grpInputFile.Controls.Add(Me.chkIsDir)
        Me.grpInputFile.Location = New System.Drawing.Point(10, 7)
        Me.grpInputFile.Name = "grpInputFile"
        Me.grpInputFile.Size = New System.Drawing.Size(450, 72)
        Me.grpInputFile.TabIndex = 0
        Me.grpInputFile.TabStop = False
        Me.grpInputFile.Text = "Input Path:"
        '
        'btnBrowseFile
        '
        Me.btnBrowseFile.Location = New System.Drawing.Point(329, 40)
        Me.btnBrowseFile.Name = "btnBrowseFile"
        Me.btnBrowseFile.Size = New System.Drawing.Size(111, 23)
        Me.btnBrowseFile.TabIndex = 12
        Me.btnBrowseFile.Text = "Browse for File..."
        '
        'txtInputFile
        '
        Me.txtInputFile.Location = New System.Drawing.Point(8, 16)
        Me.txtInputFile.Name = "txtInputFile"
        Me.txtInputFile.Size = New System.Drawing.Size(432, 20)
        Me.txtInputFile.TabIndex = 0
        Me.txtInputFile.Text = ""
        '
        'btnBrowseFolder
        '
        Me.btnBrowseFolder.Location = New System.Drawing.Point(201, 41)
        Me.btnBrowseFolder.Name = "btnBrowseFolder"
        Me.btnBrowseFolder.Size = New System.Drawing.Size(111, 23)
        Me.btnBrowseFolder.TabIndex = 11
        Me.btnBrowseFolder.Text = "Browse for Folder..."
        '
        'chkIsDir
        '
        Me.chkIsDir.Location = New System.Drawing.Point(8, 32)
        Me.chkIsDir.Name = "chkIsDir"
        Me.chkIsDir.Size = New System.Drawing.Size(112, 32)
        Me.chkIsDir.TabIndex = 6
        Me.chkIsDir.Text = "Input Is Directory"
        '
        'grpSearchText
        '
        Me.grpSearchText.Controls.Add(Me.txtSearchText)
        Me.grpSearchText.Location = New System.Drawing.Point(11, 87)
        Me.grpSearchText.Name = "grpSearchText"
        Me.grpSearchText.Size = New System.Drawing.Size(449, 48)
        Me.grpSearchText.TabIndex = 1
        Me.grpSearchText.TabStop = False
        Me.grpSearchText.Text = "Search Text:"
        '
        'txtSearchText
        '
        Me.txtSearchText.Location = New System.Drawing.Point(8, 16)
        Me.txtSearchText.Name = "txtSearchText"
        Me.txtSearchText.Size = New System.Drawing.Size(432, 20)
        Me.txtSearchText.TabIndex = 0
        Me.txtSearchText.Text = ""
        '
        'grpOutputFile
        '
        Me.grpOutputFile.Controls.Add(Me.txtOutputFile)
        Me.grpOutputFile.Location = New System.Drawing.Point(10, 143)
        Me.grpOutputFile.Name = "grpOutputFile"
        Me.grpOutputFile.Size = New System.Drawing.Size(450, 48)
        Me.grpOutputFile.TabIndex = 2
        Me.grpOutputFile.TabStop = False
        Me.grpOutputFile.Text = "Output File:"
        '
        'txtOutputFile
        '
        Me.txtOutputFile.Location = New System.Drawing.Point(8, 16)
        Me.txtOutputFile.Name = "txtOutputFile"
        Me.txtOutputFile.Size = New System.Drawing.Size(432, 20)
        Me.txtOutputFile.TabIndex = 0
        Me.txtOutputFile.Text = ""
        '
        'btnGo
        '
        Me.btnGo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGo.Location = New System.Drawing.Point(10, 198)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.TabIndex = 3
        Me.btnGo.Text = "Go!"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 225)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(448, 14)
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Visible = False
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnExit.Location = New System.Drawing.Point(105, 198)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.TabIndex = 5
        Me.btnExit.Text = "Exit"
        '
        'btnPause
        '
        Me.btnPause.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPause.Location = New System.Drawing.Point(289, 198)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.TabIndex = 8
        Me.btnPause.Text = "Pause"
        Me.btnPause.Visible = False
        '
        'btnQuit
        '
        Me.btnQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnQuit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnQuit.Location = New System.Drawing.Point(386, 197)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.TabIndex = 9
        Me.btnQuit.Text = "Quit"
        Me.btnQuit.Visible = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 242)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(471, 16)
        Me.StatusBar1.TabIndex = 10
        '
        'Form1
        '
        Me.AcceptButton = Me.btnGo
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(471, 258)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnPause)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.grpOutputFile)
        Me.Controls.Add(Me.grpSearchText)
        Me.Controls.Add(Me.grpInputFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parse My Log..."
        Me.grpInputFile.ResumeLayout(False)
        Me.grpSearchText.ResumeLayout(False)
        Me.grpOutputFile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
