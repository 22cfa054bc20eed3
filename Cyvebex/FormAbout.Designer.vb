Partial Class FormAbout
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

    Friend WithEvents lblSplashVersion As System.Windows.Forms.Label
    Friend WithEvents lnkSupport As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSplashUses As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents picSplashLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblSplashCopyright As System.Windows.Forms.Label
    Friend WithEvents lnkCyveBex As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.picSplashLogo = New System.Windows.Forms.PictureBox
        Me.lblSplashVersion = New System.Windows.Forms.Label
        Me.lblSplashUses = New System.Windows.Forms.Label
        Me.lblSplashCopyright = New System.Windows.Forms.Label
        Me.lnkCyveBex = New System.Windows.Forms.LinkLabel
        Me.lnkSupport = New System.Windows.Forms.LinkLabel
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'picSplashLogo
        '
        Me.picSplashLogo.Location = New System.Drawing.Point(16, 16)
        Me.picSplashLogo.Name = "picSplashLogo"
        Me.picSplashLogo.Size = New System.Drawing.Size(368, 100)
        Me.picSplashLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSplashLogo.TabIndex = 0
        Me.picSplashLogo.TabStop = False
        '
        'lblSplashVersion
        '
        Me.lblSplashVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSplashVersion.Location = New System.Drawing.Point(16, 124)
        Me.lblSplashVersion.Name = "lblSplashVersion"
        Me.lblSplashVersion.Size = New System.Drawing.Size(368, 16)
        Me.lblSplashVersion.TabIndex = 1
        Me.lblSplashVersion.Text = "Recipe CyveBex Version "
        '
        'lblSplashUses
        '
        Me.lblSplashUses.Location = New System.Drawing.Point(16, 146)
        Me.lblSplashUses.Name = "lblSplashUses"
        Me.lblSplashUses.Size = New System.Drawing.Size(368, 32)
        Me.lblSplashUses.TabIndex = 2
        '
        'lblSplashCopyright
        '
        Me.lblSplashCopyright.Location = New System.Drawing.Point(16, 184)
        Me.lblSplashCopyright.Name = "lblSplashCopyright"
        Me.lblSplashCopyright.Size = New System.Drawing.Size(368, 16)
        Me.lblSplashCopyright.TabIndex = 3
        Me.lblSplashCopyright.Text = "Copyright (c) Melnenix Software. All rights reserved."
        '
        'lnkCyveBex
        '
        Me.lnkCyveBex.Location = New System.Drawing.Point(16, 204)
        Me.lnkCyveBex.Name = "lnkCyveBex"
        Me.lnkCyveBex.Size = New System.Drawing.Size(368, 16)
        Me.lnkCyveBex.TabIndex = 4
        Me.lnkCyveBex.TabStop = True
        Me.lnkCyveBex.Text = "www.mealplanner.example"
        '
        'lnkSupport
        '
        Me.lnkSupport.Location = New System.Drawing.Point(16, 222)
        Me.lnkSupport.Name = "lnkSupport"
        Me.lnkSupport.Size = New System.Drawing.Size(368, 16)
        Me.lnkSupport.TabIndex = 5
        Me.lnkSupport.TabStop = True
        Me.lnkSupport.Text = "support@helpdesk.example"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.Location = New System.Drawing.Point(162, 248)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'FormAbout
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(400, 282)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOK, Me.lnkSupport, Me.lnkCyveBex, Me.lblSplashCopyright, Me.lblSplashUses, Me.lblSplashVersion, Me.picSplashLogo})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Recipe CyveBex"
        Me.ResumeLayout(False)

    End Sub

End Class
