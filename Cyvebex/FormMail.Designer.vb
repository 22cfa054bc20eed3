Partial Class FormMail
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
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents UTESubjectTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents UTEMessageTxt As System.Windows.Forms.TextBox
    Friend WithEvents UTEServerTxt As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents UTEToTxt As Infragistics.Win.UltraWinEditors.UltraComboEditor

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents UTEFromTxt As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormMail))
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.UTEFromTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.btnSend = New System.Windows.Forms.Button
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblServer = New System.Windows.Forms.Label
        Me.UTESubjectTxt = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblSubject = New System.Windows.Forms.Label
        Me.UTEMessageTxt = New System.Windows.Forms.TextBox
        Me.UTEServerTxt = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.UTEToTxt = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 497
        Me.ReSize1.InitialHostContainerWidth = 660
        Me.ReSize1.Tag = Nothing
        '
        'UTEFromTxt
        '
        Appearance1.BackColor = System.Drawing.Color.Moccasin
        Appearance1.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTEFromTxt.Appearance = Appearance1
        Me.UTEFromTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTEFromTxt.Location = New System.Drawing.Point(104, 8)
        Me.UTEFromTxt.MaxLength = 255
        Me.UTEFromTxt.Name = "UTEFromTxt"
        Me.UTEFromTxt.Size = New System.Drawing.Size(548, 19)
        Me.UTEFromTxt.SupportThemes = False
        Me.UTEFromTxt.TabIndex = 1
        Me.UTEFromTxt.Text = "UTEFromTxt"
        Me.ToolTip1.SetToolTip(Me.UTEFromTxt, "Type your name and/or e-mail address")
        Me.UTEFromTxt.WordWrap = False
        '
        'btnSend
        '
        Me.btnSend.BackColor = System.Drawing.SystemColors.Control
        Me.btnSend.Location = New System.Drawing.Point(293, 464)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.TabIndex = 7
        Me.btnSend.Text = "Send"
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(8, 12)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(72, 16)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "From:"
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(8, 68)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(72, 16)
        Me.lblTo.TabIndex = 6
        Me.lblTo.Text = "To:"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(493, 464)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        '
        'lblServer
        '
        Me.lblServer.Location = New System.Drawing.Point(8, 40)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(92, 16)
        Me.lblServer.TabIndex = 9
        Me.lblServer.Text = "Your Mail Server:"
        '
        'UTESubjectTxt
        '
        Appearance2.BackColor = System.Drawing.Color.Moccasin
        Appearance2.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
        Me.UTESubjectTxt.Appearance = Appearance2
        Me.UTESubjectTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Me.UTESubjectTxt.Location = New System.Drawing.Point(104, 92)
        Me.UTESubjectTxt.MaxLength = 255
        Me.UTESubjectTxt.Name = "UTESubjectTxt"
        Me.UTESubjectTxt.Size = New System.Drawing.Size(548, 19)
        Me.UTESubjectTxt.SupportThemes = False
        Me.UTESubjectTxt.TabIndex = 4
        Me.UTESubjectTxt.Text = "UTESubjectTxt"
        Me.ToolTip1.SetToolTip(Me.UTESubjectTxt, "Type the subject of your e-mail")
        Me.UTESubjectTxt.WordWrap = False
        '
        'lblSubject
        '
        Me.lblSubject.Location = New System.Drawing.Point(8, 96)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(72, 16)
        Me.lblSubject.TabIndex = 11
        Me.lblSubject.Text = "Subject:"
        '
        'UTEMessageTxt
        '
        Me.UTEMessageTxt.AcceptsReturn = True
        Me.UTEMessageTxt.AcceptsTab = True
        Me.UTEMessageTxt.BackColor = System.Drawing.Color.Moccasin
        Me.UTEMessageTxt.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UTEMessageTxt.Location = New System.Drawing.Point(8, 120)
        Me.UTEMessageTxt.MaxLength = 262144
        Me.UTEMessageTxt.Multiline = True
        Me.UTEMessageTxt.Name = "UTEMessageTxt"
        Me.UTEMessageTxt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.UTEMessageTxt.Size = New System.Drawing.Size(644, 332)
        Me.UTEMessageTxt.TabIndex = 5
        Me.UTEMessageTxt.Text = "UTEMessageTxt"
        '
        'UTEServerTxt
        '
        Appearance3.BackColor = System.Drawing.Color.Moccasin
        Me.UTEServerTxt.Appearance = Appearance3
        Me.UTEServerTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Appearance4.BackColor = System.Drawing.Color.Moccasin
        Me.UTEServerTxt.ItemAppearance = Appearance4
        Me.UTEServerTxt.Location = New System.Drawing.Point(104, 36)
        Me.UTEServerTxt.MaxDropDownItems = 30
        Me.UTEServerTxt.MaxLength = 255
        Me.UTEServerTxt.Name = "UTEServerTxt"
        Me.UTEServerTxt.NullText = ""
        Me.UTEServerTxt.Size = New System.Drawing.Size(548, 19)
        Me.UTEServerTxt.SupportThemes = False
        Me.UTEServerTxt.TabIndex = 2
        Me.UTEServerTxt.Text = "UTEServerTxt"
        Me.ToolTip1.SetToolTip(Me.UTEServerTxt, "Type your SMTP Server code (provided by your ISP) or click on the right hand butto" & _
                "n to select a server")
        '
        'UTEToTxt
        '
        Appearance5.BackColor = System.Drawing.Color.Moccasin
        Me.UTEToTxt.Appearance = Appearance5
        Me.UTEToTxt.BorderStyle = Infragistics.Win.UIElementBorderStyle.InsetSoft
        Appearance6.BackColor = System.Drawing.Color.Moccasin
        Me.UTEToTxt.ItemAppearance = Appearance6
        Me.UTEToTxt.Location = New System.Drawing.Point(104, 64)
        Me.UTEToTxt.MaxDropDownItems = 30
        Me.UTEToTxt.MaxLength = 255
        Me.UTEToTxt.Name = "UTEToTxt"
        Me.UTEToTxt.NullText = ""
        Me.UTEToTxt.Size = New System.Drawing.Size(548, 19)
        Me.UTEToTxt.SupportThemes = False
        Me.UTEToTxt.TabIndex = 3
        Me.UTEToTxt.Text = "UTEToTxt"
        Me.ToolTip1.SetToolTip(Me.UTEToTxt, "Type a valid e-mail destination or click on the right hand button to select a rec" & _
                "ently used address")
        '
        'btnHelp
        '
        Me.btnHelp.BackColor = System.Drawing.SystemColors.Control
        Me.btnHelp.Location = New System.Drawing.Point(93, 464)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 6
        Me.btnHelp.Text = "Help"
        '
        'FormMail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(660, 497)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnHelp, Me.UTEToTxt, Me.UTEServerTxt, Me.UTEMessageTxt, Me.UTESubjectTxt, Me.lblSubject, Me.lblServer, Me.btnCancel, Me.lblTo, Me.UTEFromTxt, Me.btnSend, Me.lblFrom})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "FormMail"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-Mail Recipe"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnHelp As System.Windows.Forms.Button

    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize

End Class
