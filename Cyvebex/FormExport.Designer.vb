Partial Class FormExport
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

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
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraOptionSetItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraOptionSetItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraOptionSetItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraOptionSetItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraOptionSetItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormExport))
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.uosRecipes = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.uosFormat = New Infragistics.Win.UltraWinEditors.UltraOptionSet
        Me.lblExport1 = New System.Windows.Forms.Label
        Me.lblExport2 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 189
        Me.ReSize1.InitialHostContainerWidth = 512
        Me.ReSize1.Tag = Nothing
        '
        'uosRecipes
        '
        Appearance1.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.uosRecipes.Appearance = Appearance1
        Me.uosRecipes.BackColor = System.Drawing.Color.Moccasin
        Me.uosRecipes.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.uosRecipes.ItemAppearance = Appearance2
        UltraOptionSetItem1.DataValue = "Selected Recipe"
        UltraOptionSetItem1.DisplayText = ""
        UltraOptionSetItem2.DataValue = "Selected Group"
        UltraOptionSetItem2.DisplayText = ""
        UltraOptionSetItem3.DataValue = "All Recipes"
        Me.uosRecipes.Items.Add(UltraOptionSetItem1)
        Me.uosRecipes.Items.Add(UltraOptionSetItem2)
        Me.uosRecipes.Items.Add(UltraOptionSetItem3)
        Me.uosRecipes.ItemSpacingVertical = 4
        Me.uosRecipes.Location = New System.Drawing.Point(8, 24)
        Me.uosRecipes.Name = "uosRecipes"
        Me.uosRecipes.Size = New System.Drawing.Size(496, 56)
        Me.uosRecipes.TabIndex = 1
        '
        'uosFormat
        '
        Appearance3.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.uosFormat.Appearance = Appearance3
        Me.uosFormat.BackColor = System.Drawing.Color.Moccasin
        Me.uosFormat.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.uosFormat.ItemAppearance = Appearance4
        UltraOptionSetItem4.DataValue = "MM7 Normal"
        UltraOptionSetItem4.DisplayText = ""
        UltraOptionSetItem5.DataValue = "NB1 XML"
        Me.uosFormat.Items.Add(UltraOptionSetItem4)
        Me.uosFormat.Items.Add(UltraOptionSetItem5)
        Me.uosFormat.ItemSpacingVertical = 4
        Me.uosFormat.Location = New System.Drawing.Point(8, 104)
        Me.uosFormat.Name = "uosFormat"
        Me.uosFormat.Size = New System.Drawing.Size(496, 40)
        Me.uosFormat.TabIndex = 2
        '
        'lblExport1
        '
        Me.lblExport1.AutoSize = True
        Me.lblExport1.Location = New System.Drawing.Point(8, 8)
        Me.lblExport1.Name = "lblExport1"
        Me.lblExport1.Size = New System.Drawing.Size(85, 13)
        Me.lblExport1.TabIndex = 1
        Me.lblExport1.Text = "Recipe Options:"
        '
        'lblExport2
        '
        Me.lblExport2.AutoSize = True
        Me.lblExport2.Location = New System.Drawing.Point(8, 88)
        Me.lblExport2.Name = "lblExport2"
        Me.lblExport2.Size = New System.Drawing.Size(85, 13)
        Me.lblExport2.TabIndex = 3
        Me.lblExport2.Text = "Format Options:"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(375, 156)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'btnExport
        '
        Me.btnExport.BackColor = System.Drawing.SystemColors.Control
        Me.btnExport.Location = New System.Drawing.Point(219, 156)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.TabIndex = 4
        Me.btnExport.Text = "Export"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.RestoreDirectory = True
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(63, 156)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "Help"
        '
        'FormExport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(512, 189)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.btnCancel, Me.btnExport, Me.lblExport2, Me.lblExport1, Me.uosFormat, Me.uosRecipes})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormExport"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Recipes"
        Me.ResumeLayout(False)

    End Sub
#End Region


    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents uosFormat As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents uosRecipes As Infragistics.Win.UltraWinEditors.UltraOptionSet
    Friend WithEvents lblExport2 As System.Windows.Forms.Label
    Friend WithEvents lblExport1 As System.Windows.Forms.Label

End Class
