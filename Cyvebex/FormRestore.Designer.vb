Partial Class FormRestore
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

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblInstructions10 As System.Windows.Forms.Label
    Friend WithEvents txtBackup As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblInstructions20 As System.Windows.Forms.Label
    Friend WithEvents lblInstructionsNote As System.Windows.Forms.Label
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblInstructions10 = New System.Windows.Forms.Label
        Me.txtBackup = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.lblInstructions20 = New System.Windows.Forms.Label
        Me.lblInstructionsNote = New System.Windows.Forms.Label
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(168, 4)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(216, 19)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "RESTORE INSTRUCTIONS"
        '
        'lblInstructions10
        '
        Me.lblInstructions10.Location = New System.Drawing.Point(4, 32)
        Me.lblInstructions10.Name = "lblInstructions10"
        Me.lblInstructions10.Size = New System.Drawing.Size(544, 16)
        Me.lblInstructions10.TabIndex = 4
        Me.lblInstructions10.Text = "1. Click on the ""Browse"" button and choose the backup copy of your Recipes (NBBACKUP.MDB)."
        '
        'txtBackup
        '
        Me.txtBackup.Location = New System.Drawing.Point(16, 52)
        Me.txtBackup.Name = "txtBackup"
        Me.txtBackup.ReadOnly = True
        Me.txtBackup.Size = New System.Drawing.Size(440, 20)
        Me.txtBackup.TabIndex = 5
        Me.txtBackup.TabStop = False
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.Location = New System.Drawing.Point(464, 51)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.TabIndex = 1
        Me.btnBrowse.Text = "Browse..."
        '
        'lblInstructions20
        '
        Me.lblInstructions20.Location = New System.Drawing.Point(4, 84)
        Me.lblInstructions20.Name = "lblInstructions20"
        Me.lblInstructions20.Size = New System.Drawing.Size(544, 16)
        Me.lblInstructions20.TabIndex = 6
        Me.lblInstructions20.Text = "2. Click on the ""Restore"" button. Recipe CyveBex closes; start it again to use the restored Recipes."
        '
        'btnRestore
        '
        Me.btnRestore.BackColor = System.Drawing.SystemColors.Control
        Me.btnRestore.Enabled = False
        Me.btnRestore.Location = New System.Drawing.Point(164, 116)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.TabIndex = 2
        Me.btnRestore.Text = "Restore"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(313, 116)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'lblInstructionsNote
        '
        Me.lblInstructionsNote.Location = New System.Drawing.Point(0, 156)
        Me.lblInstructionsNote.Name = "lblInstructionsNote"
        Me.lblInstructionsNote.Size = New System.Drawing.Size(544, 28)
        Me.lblInstructionsNote.TabIndex = 8
        Me.lblInstructionsNote.Text = "NOTE: The backup replaces all your Recipes. Changes made since the backup was taken are lost."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "NBBACKUP.MDB"
        Me.OpenFileDialog1.Filter = "Recipe CyveBex backup (*.mdb)|*.mdb;*.MDB|All files (*.*)|*.*"
        Me.OpenFileDialog1.RestoreDirectory = True
        Me.OpenFileDialog1.Title = "Restore"
        '
        'FormRestore
        '
        Me.AcceptButton = Me.btnRestore
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(552, 189)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInstructionsNote, Me.btnCancel, Me.btnRestore, Me.lblInstructions20, Me.btnBrowse, Me.txtBackup, Me.lblInstructions10, Me.lblTitle})
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRestore"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Restore"
        Me.ResumeLayout(False)

    End Sub

End Class
