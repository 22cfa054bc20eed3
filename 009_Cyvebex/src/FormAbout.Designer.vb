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

End Class
