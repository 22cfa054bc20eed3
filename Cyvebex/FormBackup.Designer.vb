Partial Class FormBackup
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

    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents uosDrive As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents lblInstructions20 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions11 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions30 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions10 As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblInstructionsNote As System.Windows.Forms.Label
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents btnHelp As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormBackup))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblInstructions10 = New System.Windows.Forms.Label
        Me.lblInstructions11 = New System.Windows.Forms.Label
        Me.lblInstructions20 = New System.Windows.Forms.Label
        Me.uosDrive = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.lblInstructions30 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBackup = New System.Windows.Forms.Button
        Me.lblInstructionsNote = New System.Windows.Forms.Label
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(172, 4)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(208, 19)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "BACKUP INSTRUCTIONS"
        '
        'lblInstructions10
        '
        Me.lblInstructions10.Location = New System.Drawing.Point(4, 32)
        Me.lblInstructions10.Name = "lblInstructions10"
        Me.lblInstructions10.Size = New System.Drawing.Size(544, 16)
        Me.lblInstructions10.TabIndex = 1
        Me.lblInstructions10.Text = "1. Your Recipes will be backed up to diskettes. Insert a formatted diskette in th" & _
            "e diskette drive."
        '
        'lblInstructions11
        '
        Me.lblInstructions11.Location = New System.Drawing.Point(4, 48)
        Me.lblInstructions11.Name = "lblInstructions11"
        Me.lblInstructions11.Size = New System.Drawing.Size(544, 16)
        Me.lblInstructions11.TabIndex = 2
        Me.lblInstructions11.Text = "    CAUTION: all data will be erased from the diskette before proceeding with th" & _
            "e backup."
        '
        'lblInstructions20
        '
        Me.lblInstructions20.Location = New System.Drawing.Point(4, 68)
        Me.lblInstructions20.Name = "lblInstructions20"
        Me.lblInstructions20.Size = New System.Drawing.Size(284, 16)
        Me.lblInstructions20.TabIndex = 3
        Me.lblInstructions20.Text = "2. Select diskette drive A or B, by clicking on the letters:"
        '
        'uosDrive
        '
        Appearance1.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.uosDrive.Appearance = Appearance1
        Me.uosDrive.BackColor = System.Drawing.Color.Moccasin
        Me.uosDrive.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.uosDrive.ItemAppearance = Appearance2
        Me.uosDrive.ItemOrigin = New System.Drawing.Point(10, 0)
        ValueListItem1.DataValue = "A:"
        ValueListItem1.DisplayText = "A:"
        ValueListItem2.DataValue = "B:"
        ValueListItem2.DisplayText = "B:"
        Me.uosDrive.Items.Add(ValueListItem1)
        Me.uosDrive.Items.Add(ValueListItem2)
        Me.uosDrive.ItemSpacingHorizontal = 30
        Me.uosDrive.Location = New System.Drawing.Point(292, 68)
        Me.uosDrive.Name = "uosDrive"
        Me.uosDrive.Size = New System.Drawing.Size(120, 16)
        Me.uosDrive.TabIndex = 1
        '
        'lblInstructions30
        '
        Me.lblInstructions30.Location = New System.Drawing.Point(4, 88)
        Me.lblInstructions30.Name = "lblInstructions30"
        Me.lblInstructions30.Size = New System.Drawing.Size(544, 16)
        Me.lblInstructions30.TabIndex = 5
        Me.lblInstructions30.Text = "3. Click on the ""Backup"" button and the process will start. You can interrupt the" & _
            " process by typing Ctrl-C."
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(387, 120)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnBackup
        '
        Me.btnBackup.BackColor = System.Drawing.SystemColors.Control
        Me.btnBackup.Location = New System.Drawing.Point(238, 120)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.TabIndex = 3
        Me.btnBackup.Text = "Backup"
        '
        'lblInstructionsNote
        '
        Me.lblInstructionsNote.Location = New System.Drawing.Point(0, 160)
        Me.lblInstructionsNote.Name = "lblInstructionsNote"
        Me.lblInstructionsNote.Size = New System.Drawing.Size(544, 28)
        Me.lblInstructionsNote.TabIndex = 8
        Me.lblInstructionsNote.Text = "NOTE: The number of required diskettes depends on the data volume and on the disk" & _
            "ette capacity. Be sure to number them if the program asks for more than one disk" & _
            "ette."
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 189
        Me.ReSize1.InitialHostContainerWidth = 552
        Me.ReSize1.Tag = Nothing
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(90, 120)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "Help"
        '
        'FormBackup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(552, 189)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.lblInstructionsNote, Me.btnCancel, Me.btnBackup, Me.lblInstructions30, Me.uosDrive, Me.lblInstructions20, Me.lblInstructions11, Me.lblInstructions10, Me.lblTitle})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBackup"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Backup"
        Me.ResumeLayout(False)

    End Sub

End Class
