Partial Class FormOptions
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormOptions))
        Dim appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.PanelOptions = New System.Windows.Forms.Panel
        Me.lblShowToAddress = New System.Windows.Forms.Label
        Me.chkCompactDB = New System.Windows.Forms.CheckBox
        Me.chkSpell = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.UMEShowToAddress = New Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
        Me.btnHelp = New System.Windows.Forms.Button
        Me.PanelOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 161
        Me.ReSize1.InitialHostContainerWidth = 440
        Me.ReSize1.Tag = Nothing
        '
        'PanelOptions
        '
        Me.PanelOptions.BackColor = System.Drawing.Color.Moccasin
        Me.PanelOptions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelOptions.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblShowToAddress, Me.chkCompactDB, Me.chkSpell})
        Me.PanelOptions.Location = New System.Drawing.Point(8, 8)
        Me.PanelOptions.Name = "PanelOptions"
        Me.PanelOptions.Size = New System.Drawing.Size(424, 108)
        Me.PanelOptions.TabIndex = 8
        '
        'lblShowToAddress
        '
        Me.lblShowToAddress.Location = New System.Drawing.Point(64, 72)
        Me.lblShowToAddress.Name = "lblShowToAddress"
        Me.lblShowToAddress.Size = New System.Drawing.Size(356, 16)
        Me.lblShowToAddress.TabIndex = 3
        Me.lblShowToAddress.Text = "Number of recently used 'To' E-Mail addresses to show"
        '
        'chkCompactDB
        '
        Me.chkCompactDB.Location = New System.Drawing.Point(8, 40)
        Me.chkCompactDB.Name = "chkCompactDB"
        Me.chkCompactDB.Size = New System.Drawing.Size(412, 20)
        Me.chkCompactDB.TabIndex = 2
        Me.chkCompactDB.Text = "Compact Recipe Database on Exit (Recommended)"
        '
        'chkSpell
        '
        Me.chkSpell.Location = New System.Drawing.Point(8, 12)
        Me.chkSpell.Name = "chkSpell"
        Me.chkSpell.Size = New System.Drawing.Size(412, 20)
        Me.chkSpell.TabIndex = 1
        Me.chkSpell.Text = "Spell Check Recipes before saving"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(339, 128)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Location = New System.Drawing.Point(183, 128)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'UMEShowToAddress
        '
        appearance11.BackColor = System.Drawing.Color.Moccasin
        appearance11.TextHAlign = Infragistics.Win.HAlign.Right
        appearance11.TextVAlign = Infragistics.Win.VAlign.Middle
        Me.UMEShowToAddress.Appearance = appearance11
        Me.UMEShowToAddress.AutoSize = False
        Me.UMEShowToAddress.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.UMEShowToAddress.DisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals
        Me.UMEShowToAddress.EditAs = CType(5, Infragistics.Win.UltraWinMaskedEdit.EditAsType)
        Me.UMEShowToAddress.InputMask = "nnn"
        Me.UMEShowToAddress.Location = New System.Drawing.Point(16, 80)
        Me.UMEShowToAddress.MaxValue = CType(999, Short)
        Me.UMEShowToAddress.MinValue = CType(1, Short)
        Me.UMEShowToAddress.Name = "UMEShowToAddress"
        Me.UMEShowToAddress.Nullable = False
        Me.UMEShowToAddress.ReadOnly = False
        Me.UMEShowToAddress.Size = New System.Drawing.Size(48, 20)
        Me.UMEShowToAddress.SpinButtonDisplayStyle = CType(2, Infragistics.Win.SpinButtonDisplayStyle)
        Me.UMEShowToAddress.SpinButtonStyle = Infragistics.Win.UIElementButtonStyle.Default
        Me.UMEShowToAddress.TabIndex = 3
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(27, 128)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "Help"
        '
        'FormOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(440, 161)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.UMEShowToAddress, Me.PanelOptions, Me.btnCancel, Me.btnOK})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormOptions"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "General Configuration Options"
        Me.PanelOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents PanelOptions As System.Windows.Forms.Panel
    Friend WithEvents chkCompactDB As System.Windows.Forms.CheckBox
    Friend WithEvents chkSpell As System.Windows.Forms.CheckBox
    Friend WithEvents UMEShowToAddress As Infragistics.Win.UltraWinMaskedEdit.UltraMaskedEdit
    Friend WithEvents lblShowToAddress As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
End Class
