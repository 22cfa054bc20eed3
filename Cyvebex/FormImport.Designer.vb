Partial Public Class FormImport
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
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents uosFormat As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents uosXML As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents lblImport1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents lblImport2 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim ValueListItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim ValueListItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormImport))
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.lblImport1 = New System.Windows.Forms.Label
        Me.uosFormat = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.lblImport2 = New System.Windows.Forms.Label
        Me.uosXML = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 189.0R
        Me.ReSize1.InitialHostContainerWidth = 512.0R
        Me.ReSize1.Tag = Nothing
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(375, 160)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.SystemColors.Control
        Me.btnImport.Location = New System.Drawing.Point(219, 160)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import"
        '
        'lblImport1
        '
        Me.lblImport1.AutoSize = True
        Me.lblImport1.Location = New System.Drawing.Point(8, 8)
        Me.lblImport1.Name = "lblImport1"
        Me.lblImport1.Size = New System.Drawing.Size(85, 13)
        Me.lblImport1.TabIndex = 7
        Me.lblImport1.Text = "Format Options:"
        '
        'uosFormat
        '
        Appearance1.ThemedElementAlpha = CType(3, Infragistics.Win.Alpha)
        Me.uosFormat.Appearance = Appearance1
        Me.uosFormat.BackColor = System.Drawing.Color.Moccasin
        Me.uosFormat.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.uosFormat.ItemAppearance = Appearance2
        ValueListItem1.DataValue = "MM7 Normal"
        ValueListItem1.DisplayText = ""
        ValueListItem2.DataValue = "NB1 XML"
        Me.uosFormat.Items.Add(ValueListItem1)
        Me.uosFormat.Items.Add(ValueListItem2)
        Me.uosFormat.ItemSpacingVertical = 4
        Me.uosFormat.Location = New System.Drawing.Point(8, 24)
        Me.uosFormat.Name = "uosFormat"
        Me.uosFormat.Size = New System.Drawing.Size(496, 40)
        Me.uosFormat.TabIndex = 1
        '
        'lblImport2
        '
        Me.lblImport2.AutoSize = True
        Me.lblImport2.Location = New System.Drawing.Point(8, 72)
        Me.lblImport2.Name = "lblImport2"
        Me.lblImport2.Size = New System.Drawing.Size(108, 13)
        Me.lblImport2.TabIndex = 11
        Me.lblImport2.Text = "XML Import Options:"
        '
        'uosXML
        '
        Appearance3.ThemedElementAlpha = CType(3, Infragistics.Win.Alpha)
        Me.uosXML.Appearance = Appearance3
        Me.uosXML.BackColor = System.Drawing.Color.Moccasin
        Me.uosXML.BorderStyle = CType(7, Infragistics.Win.UIElementBorderStyle)
        Me.uosXML.ItemAppearance = Appearance4
        ValueListItem3.DataValue = "Imported Recipe Group"
        ValueListItem4.DataValue = "Original Groups"
        ValueListItem4.DisplayText = ""
        Me.uosXML.Items.Add(ValueListItem3)
        Me.uosXML.Items.Add(ValueListItem4)
        Me.uosXML.ItemSpacingVertical = 4
        Me.uosXML.Location = New System.Drawing.Point(8, 88)
        Me.uosXML.Name = "uosXML"
        Me.uosXML.Size = New System.Drawing.Size(496, 40)
        Me.uosXML.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(437, 13)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "CAUTION: make a backup before importing recipes; you could get unexpected results" & _
            "!"
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(63, 160)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        '
        'FormImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(512, 189)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.Label1, Me.lblImport2, Me.uosXML, Me.lblImport1, Me.btnCancel, Me.btnImport, Me.uosFormat})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormImport"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Recipes"
        Me.ResumeLayout(False)

    End Sub

End Class
