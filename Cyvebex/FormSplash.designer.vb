<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSplash
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelSplash As System.Windows.Forms.Panel
    Friend WithEvents lblSplashVersion As System.Windows.Forms.Label
    Friend WithEvents lnkCyveBex As System.Windows.Forms.LinkLabel
    Friend WithEvents lblSplashCopyright As System.Windows.Forms.Label
    Friend WithEvents picSplashLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblSplashUses As System.Windows.Forms.Label
    Friend WithEvents lnkSupport As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelSplash = New System.Windows.Forms.Panel
        Me.picSplashLogo = New System.Windows.Forms.PictureBox
        Me.lblSplashVersion = New System.Windows.Forms.Label
        Me.lblSplashUses = New System.Windows.Forms.Label
        Me.lblSplashCopyright = New System.Windows.Forms.Label
        Me.lnkCyveBex = New System.Windows.Forms.LinkLabel
        Me.lnkSupport = New System.Windows.Forms.LinkLabel
        Me.PanelSplash.SuspendLayout()
        CType(Me.picSplashLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelSplash
        '
        Me.PanelSplash.BackColor = System.Drawing.Color.PapayaWhip
        Me.PanelSplash.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSplash.Controls.Add(Me.picSplashLogo)
        Me.PanelSplash.Controls.Add(Me.lblSplashVersion)
        Me.PanelSplash.Controls.Add(Me.lblSplashUses)
        Me.PanelSplash.Controls.Add(Me.lblSplashCopyright)
        Me.PanelSplash.Controls.Add(Me.lnkCyveBex)
        Me.PanelSplash.Controls.Add(Me.lnkSupport)
        Me.PanelSplash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSplash.Location = New System.Drawing.Point(0, 0)
        Me.PanelSplash.Name = "PanelSplash"
        Me.PanelSplash.Size = New System.Drawing.Size(400, 250)
        Me.PanelSplash.TabIndex = 0
        '
        'picSplashLogo
        '
        Me.picSplashLogo.Location = New System.Drawing.Point(16, 16)
        Me.picSplashLogo.Name = "picSplashLogo"
        Me.picSplashLogo.Size = New System.Drawing.Size(366, 100)
        Me.picSplashLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picSplashLogo.TabIndex = 0
        Me.picSplashLogo.TabStop = False
        '
        'lblSplashVersion
        '
        Me.lblSplashVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSplashVersion.Location = New System.Drawing.Point(16, 124)
        Me.lblSplashVersion.Name = "lblSplashVersion"
        Me.lblSplashVersion.Size = New System.Drawing.Size(366, 16)
        Me.lblSplashVersion.TabIndex = 1
        Me.lblSplashVersion.Text = "Recipe CyveBex Version "
        '
        'lblSplashUses
        '
        Me.lblSplashUses.Location = New System.Drawing.Point(16, 146)
        Me.lblSplashUses.Name = "lblSplashUses"
        Me.lblSplashUses.Size = New System.Drawing.Size(366, 32)
        Me.lblSplashUses.TabIndex = 2
        '
        'lblSplashCopyright
        '
        Me.lblSplashCopyright.Location = New System.Drawing.Point(16, 184)
        Me.lblSplashCopyright.Name = "lblSplashCopyright"
        Me.lblSplashCopyright.Size = New System.Drawing.Size(366, 16)
        Me.lblSplashCopyright.TabIndex = 3
        Me.lblSplashCopyright.Text = "Copyright (c) Melnenix Software. All rights reserved."
        '
        'lnkCyveBex
        '
        Me.lnkCyveBex.Location = New System.Drawing.Point(16, 204)
        Me.lnkCyveBex.Name = "lnkCyveBex"
        Me.lnkCyveBex.Size = New System.Drawing.Size(366, 16)
        Me.lnkCyveBex.TabIndex = 4
        Me.lnkCyveBex.TabStop = True
        Me.lnkCyveBex.Text = "www.mealplanner.example"
        '
        'lnkSupport
        '
        Me.lnkSupport.Location = New System.Drawing.Point(16, 222)
        Me.lnkSupport.Name = "lnkSupport"
        Me.lnkSupport.Size = New System.Drawing.Size(366, 16)
        Me.lnkSupport.TabIndex = 5
        Me.lnkSupport.TabStop = True
        Me.lnkSupport.Text = "support@helpdesk.example"
        '
        'FormSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 250)
        Me.Controls.Add(Me.PanelSplash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recipe CyveBex"
        Me.PanelSplash.ResumeLayout(False)
        CType(Me.picSplashLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
