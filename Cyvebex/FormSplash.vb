Imports Microsoft.Win32
Imports System.IO
Imports System.Threading

''' <summary>
''' Start-up form: Main runs it, and its Load handler checks the install folder and the trial state.
''' It then shows the main window modally and closes itself once that window returns, which ends the
''' message loop.
''' </summary>
Public Class FormSplash
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Major.minor.build text, for example "2.1.5", set by RegistryCheck and appended to the
    ''' version label.
    ''' </summary>
    Public version As String
    Public userName As String
    Public licenseKey As String
    ''' <summary>
    ''' Two-digit count kept as text. Val of it drives the trial checks, and "00" means no uses
    ''' remain.
    ''' </summary>
    Public usesLeft As String

    Public Sub New()
        InitializeComponent()
    End Sub

    <STAThread()> Public Shared Sub Main()
        Dim lhThreadHandler As CustomExceptionHandler
        If Thread.CurrentThread.ApartmentState <> ApartmentState.STA Then Thread.CurrentThread.ApartmentState = ApartmentState.STA

        lhThreadHandler = New CustomExceptionHandler
        ' Exceptions raised in UI event handlers are routed to lhThreadHandler. It has to be wired
        ' before Application.Run starts the loop.
        AddHandler Application.ThreadException, AddressOf lhThreadHandler.OnThreadException

        ' The running copy is itself one of the processes with this name, so two or more means
        ' another copy is already open.
        If Process.GetProcessesByName("Cyvebex").Length >= 2 Then
            MessageBox.Show("Recipe CyveBex is already running!", "Recipe CyveBex")
        Else
            ' Start a message loop to display the splash form
            Application.Run(New FormSplash)
        End If
    End Sub

    Private Sub FormSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dlgRegister As FormRegister
        Dim osVersionString As String
        Dim CyvebexMainForm As FormMain

        osVersionString = Environment.OSVersion.ToString

        ' RegistryCheck fills version, userName, licenseKey and usesLeft, and it can end the
        ' process, so the test below depends on it running first.
        RegistryCheck()

        ' The registration dialog appears only when the key fails KeyCheck and no uses remain. For
        ' example, key "None" with usesLeft "00" shows it.
        If KeyCheck(Me.licenseKey) = False And Val(Me.usesLeft) <= 0 Then
            dlgRegister = New FormRegister
            dlgRegister.ShowDialog(Me)
            If dlgRegister.DialogResult = DialogResult.OK Then
                ' The name and key are read back from the registry rather than taken from the
                ' dialog, and then the uses label is refreshed.
                Me.userName = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex", "User Name", "")
                Me.licenseKey = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex", "License Key", "")
                SplashUses()
            Else
                End
            End If

            dlgRegister.Dispose()
        End If

        lblSplashVersion.Text = lblSplashVersion.Text & Me.version
        ' Mono maps a form shown from its own Load handler only once Load returns, unless it is hidden first.
        Me.Hide()
        Me.Show()
        Me.Activate()
        ' Load is still running on the UI thread, so DoEvents lets the splash paint before the
        ' main form is built.
        Application.DoEvents()

        CyvebexMainForm = New FormMain
        ' The main form is stored in MainForms.FormMain and given a link back to this splash
        ' through LinkSplash.
        MainForms.FormMain = CyvebexMainForm

        CyvebexMainForm.LinkSplash = Me
        ' ShowDialog blocks here until the main window closes. Only then is the main form disposed
        ' and the splash closed.
        CyvebexMainForm.ShowDialog(Me)

        CyvebexMainForm.Dispose()

        Me.Close()
    End Sub

    Private Sub lnkCyveBex_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCyveBex.LinkClicked
        Me.lnkCyveBex.LinkVisited = True
        Try
            System.Diagnostics.Process.Start("http://" & Me.lnkCyveBex.Text)
        Catch
        End Try
    End Sub

    Private Sub lnkSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSupport.LinkClicked
        Me.lnkSupport.LinkVisited = True
        Dim strMessage As String

        ' %0D%0A is a URL-encoded CR LF, which puts line breaks into the mailto body.
        strMessage = Me.lblSplashVersion.Text & "%0D%0A"
        strMessage = strMessage & "Registered To: " & Me.userName & "%0D%0A"
        ' The key is split into four groups of four characters. Mid returns empty text past the
        ' end, so key "None" gives "None" followed by three spaces.
        strMessage = strMessage & "License Key: " & Mid(Me.licenseKey, 1, 4) & " " & Mid(Me.licenseKey, 5, 4) & " " & Mid(Me.licenseKey, 9, 4) & " " & Mid(Me.licenseKey, 13, 4) & "%0D%0A"
        strMessage = strMessage & "Message: %0D%0A"


        Try
            System.Diagnostics.Process.Start("mailto:" & Me.lnkSupport.Text & "?body=" & strMessage)
        Catch
        End Try
    End Sub

    Private Sub RegistryCheck()
        Dim nRegistryKey As RegistryKey
        Dim strCheckPath As String
        Dim strVerMajor As String
        Dim strVerMinor As String
        Dim strVerBuild As String
        Dim strVerRevision As String

        ' Seeds Rnd for the random suffix written to Revision below.
        Randomize()
        ' CreateSubKey opens the key or creates it when it is absent, so the writes below also
        ' work on a first run.
        nRegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melnenix Software\Recipe CyveBex")
        strCheckPath = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex", "Path", "")
        If strCheckPath = "" Then
            ' With no recorded path, the current directory is accepted only when both files are in
            ' it, and it is then recorded as Path.
            If File.Exists("CyveBex.mdb") And File.Exists("Cyvebex.exe") Then
                nRegistryKey.SetValue("Path", CurDir)
            Else
                MessageBox.Show("Fatal Error: Recipe CyveBex files not found." & Chr(13) & Chr(10) & "Please uninstall the software and then reinstall it.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            End If
        Else
            If Directory.Exists(strCheckPath) = False Then
                MessageBox.Show("Fatal Error: Recipe CyveBex files not found." & Chr(13) & Chr(10) & "Please uninstall the software and then reinstall it.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End
            Else
                ' Makes the recorded folder current so that the relative file checks below look
                ' there.
                ChDir(strCheckPath)
                If File.Exists("CyveBex.mdb") And File.Exists("Cyvebex.exe") Then
                Else
                    MessageBox.Show("Fatal Error: Recipe CyveBex files not found." & Chr(13) & Chr(10) & "Please uninstall the software and then reinstall it.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
            End If
        End If

        strCheckPath = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex", "User Name", "")
        ' A missing name defaults to "Demo" and a missing key to "None". Both are written back so
        ' later reads find them.
        If strCheckPath = "" Then
            Me.userName = "Demo"
            nRegistryKey.SetValue("User Name", Me.userName)
        Else
            Me.userName = strCheckPath
        End If

        strCheckPath = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex", "License Key", "")
        If strCheckPath = "" Then
            Me.licenseKey = "None"
            nRegistryKey.SetValue("License Key", Me.licenseKey)
        Else
            Me.licenseKey = strCheckPath
        End If


        nRegistryKey.Close()

        strVerMajor = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major
        strVerMinor = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor
        strVerBuild = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
        Me.version = strVerMajor & "." & strVerMinor & "." & strVerBuild

        nRegistryKey = Registry.LocalMachine.CreateSubKey("Software\Melnenix Software\Recipe CyveBex\Version")
        nRegistryKey.SetValue("Major", strVerMajor)
        nRegistryKey.SetValue("Minor", strVerMinor)
        nRegistryKey.SetValue("Build", strVerBuild)

        strCheckPath = RegValueRead(RegistryHive.LocalMachine, "Software\Melnenix Software\Recipe CyveBex\Version", "Revision", "")
        If strCheckPath = "" Then
            ' A missing Revision value starts the count at 30.
            strVerRevision = "30"
        Else
            ' Only the first two characters hold the count, and the rest is the random suffix. For
            ' example, "1234567" gives 12, which is stored as "11". Anything outside 1 to 30
            ' becomes "00".
            strVerRevision = CStr(Val(Mid(strCheckPath, 1, 2))).PadLeft(2, CChar("0"))
            If Val(strVerRevision) <= 0 Or Val(strVerRevision) > 30 Then
                strVerRevision = "00"
            Else
                strVerRevision = CStr(Val(strVerRevision) - 1).PadLeft(2, CChar("0"))
            End If

        End If
        ' The count is stored followed by a random number from 0 to 9999.
        nRegistryKey.SetValue("Revision", strVerRevision & Int(10000 * Rnd()))
        nRegistryKey.Close()

        Me.usesLeft = strVerRevision
        SplashUses()

    End Sub


    Private Sub SplashUses()
        If KeyCheck(Me.licenseKey) = True Then
            lblSplashUses.Text = "Registered to:  " & Me.userName
        ElseIf Val(Me.usesLeft) = 0 Then
            lblSplashUses.Text = "Your evaluation period is over."
        Else
            ' Shows one fewer than usesLeft, so "11" reads "10 more times".
            lblSplashUses.Text = "Not registered. You can use this evaluation version " & Val(Me.usesLeft) - 1 & " more times."
        End If
    End Sub
End Class
