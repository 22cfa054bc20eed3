Partial Class FormSearch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraComboEditorItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem3 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem4 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem5 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraComboEditorItem6 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem7 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim UltraComboEditorItem8 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormSearch))
        Me.lblSearchWhat = New System.Windows.Forms.Label
        Me.lblOptions = New System.Windows.Forms.Label
        Me.UCELookInTxt = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.lblLookIn = New System.Windows.Forms.Label
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.lblMatchTxt = New System.Windows.Forms.Label
        Me.UCEMatchTxt = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.UTESearchTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblSearchWhat
        '
        Me.lblSearchWhat.Location = New System.Drawing.Point(4, 8)
        Me.lblSearchWhat.Name = "lblSearchWhat"
        Me.lblSearchWhat.Size = New System.Drawing.Size(76, 16)
        Me.lblSearchWhat.TabIndex = 0
        Me.lblSearchWhat.Text = "Search What:"
        '
        'lblOptions
        '
        Me.lblOptions.Location = New System.Drawing.Point(4, 36)
        Me.lblOptions.Name = "lblOptions"
        Me.lblOptions.Size = New System.Drawing.Size(72, 16)
        Me.lblOptions.TabIndex = 4
        Me.lblOptions.Text = "Options:"
        '
        'UCELookInTxt
        '
        Appearance1.BackColor = System.Drawing.Color.Moccasin
        Me.UCELookInTxt.Appearance = Appearance1
        Me.UCELookInTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.Thick
        Me.UCELookInTxt.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Appearance2.BackColor = System.Drawing.Color.Moccasin
        Me.UCELookInTxt.ItemAppearance = Appearance2
        UltraComboEditorItem1.DataValue = "Recipes"
        UltraComboEditorItem1.DisplayText = "Recipes"
        UltraComboEditorItem2.DataValue = "Comments"
        UltraComboEditorItem2.DisplayText = "Comments"
        UltraComboEditorItem3.DataValue = "Ingredients"
        UltraComboEditorItem3.DisplayText = "Ingredients"
        UltraComboEditorItem4.DataValue = "Preparations"
        UltraComboEditorItem4.DisplayText = "Preparations"
        UltraComboEditorItem5.DataValue = "All"
        UltraComboEditorItem5.DisplayText = "All"
        Me.UCELookInTxt.Items.Add(UltraComboEditorItem1)
        Me.UCELookInTxt.Items.Add(UltraComboEditorItem2)
        Me.UCELookInTxt.Items.Add(UltraComboEditorItem3)
        Me.UCELookInTxt.Items.Add(UltraComboEditorItem4)
        Me.UCELookInTxt.Items.Add(UltraComboEditorItem5)
        Me.UCELookInTxt.Location = New System.Drawing.Point(80, 56)
        Me.UCELookInTxt.Name = "UCELookInTxt"
        Me.UCELookInTxt.NullText = ""
        Me.UCELookInTxt.Size = New System.Drawing.Size(120, 19)
        Me.UCELookInTxt.SupportThemes = False
        Me.UCELookInTxt.TabIndex = 6
        Me.UCELookInTxt.Text = Nothing
        '
        'lblLookIn
        '
        Me.lblLookIn.Location = New System.Drawing.Point(4, 60)
        Me.lblLookIn.Name = "lblLookIn"
        Me.lblLookIn.Size = New System.Drawing.Size(72, 16)
        Me.lblLookIn.TabIndex = 5
        Me.lblLookIn.Text = "Look In:"
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 125.0R
        Me.ReSize1.InitialHostContainerWidth = 472.0R
        Me.ReSize1.Tag = Nothing
        '
        'lblMatchTxt
        '
        Me.lblMatchTxt.Location = New System.Drawing.Point(4, 84)
        Me.lblMatchTxt.Name = "lblMatchTxt"
        Me.lblMatchTxt.Size = New System.Drawing.Size(72, 16)
        Me.lblMatchTxt.TabIndex = 7
        Me.lblMatchTxt.Text = "Match:"
        '
        'UCEMatchTxt
        '
        Appearance3.BackColor = System.Drawing.Color.Moccasin
        Me.UCEMatchTxt.Appearance = Appearance3
        Me.UCEMatchTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.Thick
        Me.UCEMatchTxt.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        Appearance4.BackColor = System.Drawing.Color.Moccasin
        Me.UCEMatchTxt.ItemAppearance = Appearance4
        UltraComboEditorItem6.DataValue = "At Least One Word"
        UltraComboEditorItem6.DisplayText = "At Least One Word"
        UltraComboEditorItem7.DataValue = "All Words"
        UltraComboEditorItem7.DisplayText = "All Words"
        UltraComboEditorItem8.DataValue = "Exact Phrase"
        UltraComboEditorItem8.DisplayText = "Exact Phrase"
        Me.UCEMatchTxt.Items.Add(UltraComboEditorItem6)
        Me.UCEMatchTxt.Items.Add(UltraComboEditorItem7)
        Me.UCEMatchTxt.Items.Add(UltraComboEditorItem8)
        Me.UCEMatchTxt.Location = New System.Drawing.Point(80, 80)
        Me.UCEMatchTxt.Name = "UCEMatchTxt"
        Me.UCEMatchTxt.NullText = ""
        Me.UCEMatchTxt.Size = New System.Drawing.Size(120, 19)
        Me.UCEMatchTxt.SupportThemes = False
        Me.UCEMatchTxt.TabIndex = 8
        Me.UCEMatchTxt.Text = Nothing
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnSearch.Location = New System.Drawing.Point(392, 4)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "Search"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(392, 40)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'UTESearchTxt
        '
        Appearance5.BackColor = System.Drawing.Color.Moccasin
        Appearance5.ThemedElementAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        Me.UTESearchTxt.Appearance = Appearance5
        Me.UTESearchTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.Thick
        Me.UTESearchTxt.Location = New System.Drawing.Point(80, 4)
        Me.UTESearchTxt.MaxLength = 255
        Me.UTESearchTxt.Name = "UTESearchTxt"
        Me.UTESearchTxt.Size = New System.Drawing.Size(308, 19)
        Me.UTESearchTxt.SupportThemes = False
        Me.UTESearchTxt.TabIndex = 1
        Me.UTESearchTxt.Text = "UTESearchTxt"
        Me.UTESearchTxt.WordWrap = False
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(392, 76)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 4
        Me.btnHelp.Text = "Help"
        '
        'FormSearch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(472, 125)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.UTESearchTxt, Me.btnCancel, Me.btnSearch, Me.lblMatchTxt, Me.UCEMatchTxt, Me.lblLookIn, Me.UCELookInTxt, Me.lblOptions, Me.lblSearchWhat})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSearch"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search"
        Me.ResumeLayout(False)

    End Sub

#End Region

    'Control definition
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents UTESearchTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents UCEMatchTxt As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblSearchWhat As System.Windows.Forms.Label
    Friend WithEvents lblOptions As System.Windows.Forms.Label
    Friend WithEvents lblMatchTxt As System.Windows.Forms.Label
    Friend WithEvents lblLookIn As System.Windows.Forms.Label
    Friend WithEvents UCELookInTxt As Infragistics.Win.UltraWinEditors.UltraComboEditor

End Class
