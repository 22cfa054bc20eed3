<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRegister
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance36 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance37 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance38 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance39 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormRegister))
        Me.lblComment = New System.Windows.Forms.Label
        Me.UTEKey1 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        Me.lnkCyveBex = New System.Windows.Forms.LinkLabel
        Me.lblInstructions1 = New System.Windows.Forms.Label
        Me.lblInstructions2 = New System.Windows.Forms.Label
        Me.UTEKey2 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.UTEKey3 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblInstructions3 = New System.Windows.Forms.Label
        Me.UTEUserName = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.UTEKey4 = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.SuspendLayout()
        '
        'lblComment
        '
        Me.lblComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblComment.Location = New System.Drawing.Point(8, 8)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.Size = New System.Drawing.Size(476, 48)
        Me.lblComment.TabIndex = 4
        Me.lblComment.Text = "lblComment"
        Me.lblComment.UseMnemonic = False
        '
        'UTEKey1
        '
        Appearance35.BackColor = System.Drawing.Color.Moccasin
        Appearance35.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEKey1.Appearance = Appearance35
        Me.UTEKey1.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEKey1.Location = New System.Drawing.Point(328, 140)
        Me.UTEKey1.MaxLength = 4
        Me.UTEKey1.Name = "UTEKey1"
        Me.UTEKey1.Size = New System.Drawing.Size(36, 19)
        Me.UTEKey1.SupportThemes = False
        Me.UTEKey1.TabIndex = 3
        Me.UTEKey1.Text = "1234"
        Me.UTEKey1.WordWrap = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(301, 184)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'btnRegister
        '
        Me.btnRegister.BackColor = System.Drawing.SystemColors.Control
        Me.btnRegister.Location = New System.Drawing.Point(117, 184)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.TabIndex = 7
        Me.btnRegister.Text = "Register"
        '
        'lnkCyveBex
        '
        Me.lnkCyveBex.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkCyveBex.Location = New System.Drawing.Point(328, 64)
        Me.lnkCyveBex.Name = "lnkCyveBex"
        Me.lnkCyveBex.Size = New System.Drawing.Size(156, 16)
        Me.lnkCyveBex.TabIndex = 1
        Me.lnkCyveBex.TabStop = True
        Me.lnkCyveBex.Text = "www.mealplanner.example"
        Me.lnkCyveBex.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblInstructions1
        '
        Me.lblInstructions1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions1.Location = New System.Drawing.Point(8, 64)
        Me.lblInstructions1.Name = "lblInstructions1"
        Me.lblInstructions1.Size = New System.Drawing.Size(320, 56)
        Me.lblInstructions1.TabIndex = 9
        Me.lblInstructions1.Text = "lblInstructions1"
        Me.lblInstructions1.UseMnemonic = False
        '
        'lblInstructions2
        '
        Me.lblInstructions2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions2.Location = New System.Drawing.Point(8, 120)
        Me.lblInstructions2.Name = "lblInstructions2"
        Me.lblInstructions2.Size = New System.Drawing.Size(320, 16)
        Me.lblInstructions2.TabIndex = 10
        Me.lblInstructions2.Text = "lblInstructions2"
        Me.lblInstructions2.UseMnemonic = False
        '
        'UTEKey2
        '
        Appearance36.BackColor = System.Drawing.Color.Moccasin
        Appearance36.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEKey2.Appearance = Appearance36
        Me.UTEKey2.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEKey2.Location = New System.Drawing.Point(368, 140)
        Me.UTEKey2.MaxLength = 4
        Me.UTEKey2.Name = "UTEKey2"
        Me.UTEKey2.Size = New System.Drawing.Size(36, 19)
        Me.UTEKey2.SupportThemes = False
        Me.UTEKey2.TabIndex = 4
        Me.UTEKey2.Text = "5678"
        Me.UTEKey2.WordWrap = False
        '
        'UTEKey3
        '
        Appearance37.BackColor = System.Drawing.Color.Moccasin
        Appearance37.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEKey3.Appearance = Appearance37
        Me.UTEKey3.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEKey3.Location = New System.Drawing.Point(408, 140)
        Me.UTEKey3.MaxLength = 4
        Me.UTEKey3.Name = "UTEKey3"
        Me.UTEKey3.Size = New System.Drawing.Size(36, 19)
        Me.UTEKey3.SupportThemes = False
        Me.UTEKey3.TabIndex = 5
        Me.UTEKey3.Text = "9012"
        Me.UTEKey3.WordWrap = False
        '
        'lblInstructions3
        '
        Me.lblInstructions3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions3.Location = New System.Drawing.Point(8, 144)
        Me.lblInstructions3.Name = "lblInstructions3"
        Me.lblInstructions3.Size = New System.Drawing.Size(320, 32)
        Me.lblInstructions3.TabIndex = 13
        Me.lblInstructions3.Text = "lblInstructions3"
        Me.lblInstructions3.UseMnemonic = False
        '
        'UTEUserName
        '
        Appearance38.BackColor = System.Drawing.Color.Moccasin
        Appearance38.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEUserName.Appearance = Appearance38
        Me.UTEUserName.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEUserName.Location = New System.Drawing.Point(328, 116)
        Me.UTEUserName.MaxLength = 100
        Me.UTEUserName.Name = "UTEUserName"
        Me.UTEUserName.Size = New System.Drawing.Size(156, 19)
        Me.UTEUserName.SupportThemes = False
        Me.UTEUserName.TabIndex = 2
        Me.UTEUserName.Text = "UTEUserName"
        Me.UTEUserName.WordWrap = False
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 213.0R
        Me.ReSize1.InitialHostContainerWidth = 492.0R
        Me.ReSize1.Tag = Nothing
        '
        'UTEKey4
        '
        Appearance39.BackColor = System.Drawing.Color.Moccasin
        Appearance39.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEKey4.Appearance = Appearance39
        Me.UTEKey4.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEKey4.Location = New System.Drawing.Point(448, 140)
        Me.UTEKey4.MaxLength = 4
        Me.UTEKey4.Name = "UTEKey4"
        Me.UTEKey4.Size = New System.Drawing.Size(36, 19)
        Me.UTEKey4.SupportThemes = False
        Me.UTEKey4.TabIndex = 6
        Me.UTEKey4.Text = "3456"
        Me.UTEKey4.WordWrap = False
        '
        'FormRegister
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(492, 213)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.UTEKey4, Me.UTEUserName, Me.lblInstructions3, Me.UTEKey3, Me.UTEKey2, Me.lblInstructions2, Me.lblInstructions1, Me.lnkCyveBex, Me.UTEKey1, Me.btnCancel, Me.btnRegister, Me.lblComment})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRegister"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recipe CyveBex Registration"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UTEKey1 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblComment As System.Windows.Forms.Label
    Friend WithEvents lblInstructions1 As System.Windows.Forms.Label
    Friend WithEvents lblInstructions2 As System.Windows.Forms.Label
    Friend WithEvents UTEKey2 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UTEKey3 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblInstructions3 As System.Windows.Forms.Label
    Friend WithEvents UTEUserName As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents UTEKey4 As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lnkCyveBex As System.Windows.Forms.LinkLabel
End Class
