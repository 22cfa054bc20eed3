Imports System.Windows.Forms
Imports System.Diagnostics

Public Class FormAbout

    Public version, userName, licenseKey, usesLeft As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The four public fields are passed to UserCheck before anything here reads them; the
        ' labels and both link handlers use whatever they hold after this call.
        UserCheck(version, userName, licenseKey, usesLeft)

        lblSplashVersion.Text &= version
        SplashUses()
    End Sub

    Private Sub SplashUses()

        ' A valid key takes precedence over the use count. Otherwise Val turns usesLeft into a
        ' number, with non-numeric text giving 0, and the message shows one less than that: "5"
        ' gives 4 more times.
        If KeyCheck(licenseKey) Then
            lblSplashUses.Text = "Registered to:  " & userName
        Else
            If Val(usesLeft) = 0 Then
                lblSplashUses.Text = "Your evaluation period is over."
            Else
                lblSplashUses.Text = "Not registered. You can use this evaluation version " & (Val(usesLeft) - 1) & " more times."
            End If
        End If

    End Sub

    Private Sub lnkCyveBex_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCyveBex.LinkClicked
        lnkCyveBex.LinkVisited = True

        Try
            Process.Start("http://" & lnkCyveBex.Text)
        Catch
            Exit Sub
        End Try
    End Sub

    Private Sub lnkSupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSupport.LinkClicked
        lnkSupport.LinkVisited = True

        ' Body lines are joined with %0D%0A, the URL-encoded line break a mailto body needs.
        Dim email As String = lblSplashVersion.Text & "%0D%0A"
        email &= "Registered To: " & userName & "%0D%0A"
        ' Prints the key as four space-separated groups of four characters; for a shorter key, Mid
        ' returns shorter or empty pieces instead of failing.
        email &= "License Key: " & Mid(licenseKey, 1, 4) & " " & Mid(licenseKey, 5, 4) & " " & Mid(licenseKey, 9, 4) & " " & Mid(licenseKey, 13, 4) & "%0D%0A"
        email &= "Message: %0D%0A"

        Try
            Process.Start("mailto:" & lnkSupport.Text & "?body=" & (email))
        Catch
            Exit Sub
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A caller using ShowDialog always gets Cancel back from this button.
        DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub
End Class
