Option Strict On
Option Explicit On
''' <summary>
''' About box opened at design time by ReSizeAboutUITypeEditor; it names the component and the
''' assembly version, and nothing is read back from it.
''' </summary>
Friend Class frmAbout
    Inherits Form

#Region "Windows Form Designer generated code"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private WithEvents lblName As Label
    Private WithEvents lblVersion As Label
    Private WithEvents btnClose As Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New Label
        Me.lblVersion = New Label
        Me.btnClose = New Button
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Font = New Font(Me.Font, FontStyle.Bold)
        Me.lblName.Location = New Point(12, 12)
        Me.lblName.Size = New Size(256, 20)
        Me.lblName.Text = "ReSize .NET"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New Point(12, 36)
        Me.lblVersion.Size = New Size(256, 20)
        Me.lblVersion.Text = "Version " & GetType(frmAbout).Assembly.GetName().Version.ToString()
        '
        'btnClose
        '
        Me.btnClose.DialogResult = DialogResult.OK
        Me.btnClose.Location = New Point(193, 64)
        Me.btnClose.Size = New Size(75, 23)
        Me.btnClose.Text = "OK"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.btnClose
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New Size(280, 99)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "About ReSize .NET"
        Me.ResumeLayout(False)
    End Sub
#End Region
End Class
