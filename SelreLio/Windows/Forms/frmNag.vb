Option Strict On
Option Explicit On
''' <summary>
''' Reminder dialog of ReSizeLicenseProvider.GetLicense: created once per provider instance and
''' shown modally only for one key; closing it in any way lets licensing go on.
''' </summary>
Friend Class frmNag
    Inherits Form

#Region "Windows Form Designer generated code"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private WithEvents lblMessage As Label
    Private WithEvents btnOK As Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMessage = New Label
        Me.btnOK = New Button
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New Point(12, 12)
        Me.lblMessage.Size = New Size(296, 60)
        Me.lblMessage.Text = "ReSize .NET" & vbCrLf & vbCrLf & "Press OK to continue."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = DialogResult.OK
        Me.btnOK.Location = New Point(233, 80)
        Me.btnOK.Size = New Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'frmNag
        '
        Me.AcceptButton = Me.btnOK
        Me.ClientSize = New Size(320, 115)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "ReSize .NET"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
