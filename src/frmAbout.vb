Option Strict Off
Option Explicit On

''' <summary>
''' Shows the program's name and version as the assembly gives them, and closes on OK.
''' </summary>
Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAbout As System.Windows.Forms.Label
    ''' <summary>
    ''' Also the form's AcceptButton, so pressing Enter runs the same Click handler and closes the
    ''' dialog.
    ''' </summary>
    Friend WithEvents cmdCloseAbout As System.Windows.Forms.Button

    ''' <summary>
    ''' Title and version are read once here, when InitializeComponent sets the label text.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblAbout = New System.Windows.Forms.Label
        Me.cmdCloseAbout = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAbout
        '
        Me.lblAbout.Location = New System.Drawing.Point(16, 16)
        Me.lblAbout.Name = "lblAbout"
        Me.lblAbout.Size = New System.Drawing.Size(256, 40)
        Me.lblAbout.Text = My.Application.Info.Title & vbCrLf & "Version " & My.Application.Info.Version.ToString()
        '
        'cmdCloseAbout
        '
        Me.cmdCloseAbout.Location = New System.Drawing.Point(104, 64)
        Me.cmdCloseAbout.Name = "cmdCloseAbout"
        Me.cmdCloseAbout.Size = New System.Drawing.Size(80, 24)
        Me.cmdCloseAbout.Text = "OK"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.cmdCloseAbout
        Me.ClientSize = New System.Drawing.Size(288, 100)
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.cmdCloseAbout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About " & My.Application.Info.Title
        Me.ResumeLayout(False)
    End Sub

    Private Sub cmdCloseAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCloseAbout.Click
        Me.Close()
    End Sub
End Class
