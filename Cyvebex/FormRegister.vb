Imports Microsoft.Win32


''' <summary>
''' Dialog whose Load handler picks one of three layouts: registered, trial with uses left, or trial
''' ended. The Register button is the only path that writes a new user name and key.
''' </summary>
Public Class FormRegister
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filled as plain strings; usesLeft is turned into a number where it is used. All four are
    ''' passed to UserCheck before anything reads them, and userName and licenseKey are overwritten
    ''' after a successful registration.
    ''' </summary>
    Public version As String, userName As String, licenseKey As String, usesLeft As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Private Sub FormRegister_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Must run before KeyCheck, because the branch chosen below depends on licenseKey and
        ' usesLeft as they stand after this call.
        UserCheck(version, userName, licenseKey, usesLeft)

        If KeyCheck(licenseKey) = True Then

            FormSize()

            ' A registered copy has nothing left to submit, so the button stays disabled for the
            ' life of the dialog.
            btnRegister.Enabled = False

            lblComment.Text = "Thank you for choosing Recipe CyveBex software, the best combination of ease of use and powerful nutrition features." & ControlChars.CrLf
            lblComment.Text &= "This is a registered version. You are entitled to product support and free upgrades."

            lblInstructions1.Text = "Click on the web link to access the CyveBex web site."
            lblInstructions2.Text = "Registered to:"
            lblInstructions3.Text = "License Key:"

            UTEUserName.Text = userName
            ' Splits the key into four four-character slices, e.g. "1234567890123456" gives
            ' "1234", "5678", "9012", "3456". A shorter key leaves the later boxes short or empty,
            ' because Mid returns "" when the start is past the end.
            UTEKey1.Text = Mid(licenseKey, 1, 4)
            UTEKey2.Text = Mid(licenseKey, 5, 4)
            UTEKey3.Text = Mid(licenseKey, 9, 4)
            UTEKey4.Text = Mid(licenseKey, 13, 4)


            UTEUserName.ReadOnly = True
            UTEKey1.ReadOnly = True
            UTEKey2.ReadOnly = True
            UTEKey3.ReadOnly = True
            UTEKey4.ReadOnly = True
            ' Each editor has its own Appearance object from the designer, so recolouring one does
            ' not change the others. Matching the form's PapayaWhip makes the read-only boxes look
            ' like labels.
            UTEUserName.Appearance.BackColor = Color.PapayaWhip
            UTEKey1.Appearance.BackColor = Color.PapayaWhip
            UTEKey2.Appearance.BackColor = Color.PapayaWhip
            UTEKey3.Appearance.BackColor = Color.PapayaWhip
            UTEKey4.Appearance.BackColor = Color.PapayaWhip

        ElseIf Val(CDbl(usesLeft) > 0) Then

            ' Trial branch. The count shown is one less than usesLeft, e.g. "5" gives "4 more
            ' times".
            FormSize()

            lblComment.Text = "You can use this evaluation version " & Val(usesLeft) - 1 & " more times." & ControlChars.CrLf
            lblComment.Text &= "If you like Recipe CyveBex, please follow these 3 easy steps to register." & ControlChars.CrLf
            lblComment.Text &= "Registered users are entitled to product support and free upgrades."

            lblInstructions1.Text = "1. Click on the web link to access the CyveBex web site. Then click on 'Buy Now' and follow the instructions." & ControlChars.CrLf
            lblInstructions1.Text &= ControlChars.CrLf
            lblInstructions1.Text &= "Once you receive your Purchase Information e-mail,"
            lblInstructions2.Text = "2. Type your User Name as stated on the e-mail."
            lblInstructions3.Text = "3. Type your License Key as stated on the e-mail and click on the 'Register' button."

            ' The designer fills these boxes with sample text, so both unregistered branches blank
            ' them before the user types.
            UTEUserName.Text = ""
            UTEKey1.Text = ""
            UTEKey2.Text = ""
            UTEKey3.Text = ""
            UTEKey4.Text = ""
        Else

            ' Expired branch. FormSize is not called, so the form keeps its designer size. It is
            ' put on the taskbar and activated so the dialog can be found.
            Me.ShowInTaskbar = True

            Me.Activate()

            lblComment.Text = "You have completed the 30 use evaluation period of Recipe CyveBex software." & ControlChars.CrLf
            lblComment.Text &= "If you liked Recipe CyveBex, please follow these 3 easy steps to register." & ControlChars.CrLf
            lblComment.Text &= "Registered users are entitled to product support and free upgrades."

            lblInstructions1.Text = "1. Click on the web link to access the CyveBex web site. Then click on 'Buy Now' and follow the instructions." & ControlChars.CrLf
            lblInstructions1.Text &= ControlChars.CrLf
            lblInstructions1.Text &= "Once you receive your Purchase Information e-mail,"
            lblInstructions2.Text = "2. Type your User Name as stated on the e-mail."
            lblInstructions3.Text = "3. Type your License Key as stated on the e-mail and click on the 'Register' button."
            UTEUserName.Text = ""
            UTEKey1.Text = ""
            UTEKey2.Text = ""
            UTEKey3.Text = ""
            UTEKey4.Text = ""
        End If


    End Sub

    Private Sub FormSize()
        ' Multiplies the current size, so every extra call compounds the scale. Load calls it at
        ' most once. Recentring follows because resizing keeps the top-left corner fixed.
        Me.Width *= MainForms.FormMain.FormScaleWidth
        Me.Height *= MainForms.FormMain.FormScaleHeight

        Me.CenterToScreen()

    End Sub

    Private Sub lnkCyveBex_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCyveBex.LinkClicked

        Me.lnkCyveBex.LinkVisited = True
        Try
            System.Diagnostics.Process.Start("http://" & Me.lnkCyveBex.Text)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Enter acts like Tab, moving focus in TabIndex order: user name, key parts one to four, then
    ''' Register.
    ''' </summary>
    Private Sub UTEUserName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEUserName.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
        End If
    End Sub

    Private Sub UTEKey1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEKey1.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
        End If
    End Sub

    Private Sub UTEKey2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEKey2.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
        End If
    End Sub

    Private Sub UTEKey3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEKey3.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
        End If

    End Sub

    Private Sub UTEKey4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEKey4.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            SendKeys.Send(ControlChars.Tab)
        End If

    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim regKey As String
        Dim RegO As Microsoft.Win32.RegistryKey
        Dim strSubKey As String


        ' Each part allows at most four characters, so the joined key is at most 16. Empty boxes
        ' give a shorter string.
        regKey = UTEKey1.Text & UTEKey2.Text & UTEKey3.Text & UTEKey4.Text
        ' And, not AndAlso, so KeyCheck runs even when the name is blank. The name is trimmed for
        ' both the check and the stored value.
        If KeyCheck(regKey) = True And UTEUserName.Text.Trim <> "" Then

            userName = UTEUserName.Text.Trim
            ' The fields are updated before the registry write. An exception from opening or
            ' writing the LocalMachine key is not caught in this method.
            licenseKey = regKey
            ' record the new user name and licence key in the registry
            strSubKey = "Software\Melnenix Software\Recipe CyveBex"
            ' open the key
            RegO = Registry.LocalMachine.CreateSubKey(strSubKey)
            ' Set the key value to the value passed in
            RegO.SetValue("User Name", userName)
            RegO.SetValue("License Key", licenseKey)
            ' close the key
            RegO.Close()

            MessageBox.Show("Congratulations! Recipe CyveBex software is now registered to " & userName & ".", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' This tells the caller of ShowDialog that registration succeeded. On a failed check
            ' the dialog stays open and the fields are left unchanged.
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Else
            MessageBox.Show("User Name/Licence Key not valid.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End If


    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes with Cancel and writes nothing, whichever branch Load took.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
