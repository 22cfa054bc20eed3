Option Strict On
Option Explicit On

Imports System
Imports System.Windows.Forms
''' <summary>
''' Handles an unhandled UI-thread exception by showing its details in a Yes/No box. On Yes, it
''' builds a mailto link with a subject, the registered user, the grouped licence key and the error
''' text, and opens it with the default mail handler. Either way, the program then ends.
''' </summary>
Public Class CustomExceptionHandler

    ' Handles the exception event.
    Public version As String
    Public userName As String
    Public licenseKey As String
    Public usesLeft As String
    Public Sub OnThreadException(ByVal Sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        ' Defaults to Cancel, so that if the dialog itself fails, no mail is started.
        Dim DialogResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Dim ErrorTxt As String = ""
        Try
            DialogResult = Me.ShowThreadExceptionDialog(t.Exception, ErrorTxt)
        Catch
            Try
                ' Fallback when the dialog throws, followed by End to stop the program.
                System.Windows.Forms.MessageBox.Show("Fatal Error", "Fatal Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Stop)
            Finally
                End
            End Try
        Finally
            If DialogResult = System.Windows.Forms.DialogResult.Yes Then

                Call UserCheck(version, userName, licenseKey, usesLeft)
                Dim email As String
                Dim subject As String = "Error in Recipe CyveBex Software, version " & version
                ' "%0D%0A" is a percent-encoded CR LF, giving line breaks in the mail body.
                email = "Registered To: " & userName & "%0D%0A"
                ' A key "ABCD1234EFGH5678" becomes "ABCD 1234 EFGH 5678", and Mid gives empty
                ' strings past the key's end.
                email = email & "License Key: " & Mid(licenseKey, 1, 4) & " " & Mid(licenseKey, 5, 4) & " " & Mid(licenseKey, 9, 4) & " " & Mid(licenseKey, 13, 4) & "%0D%0A"
                email = email & Uri.EscapeDataString(ErrorTxt)
                Dim mail As String
                mail = "mailto:support@helpdesk.example?subject=" & Uri.EscapeDataString(subject) & "&body=" & email
                ' Caps the link at 2000 characters, and shorter links pass unchanged.
                mail = Mid(mail, 1, 2000)


                System.Diagnostics.Process.Start(mail)
            End If
            End
        End Try
    End Sub
    Private Function ShowThreadExceptionDialog(ByVal e As Exception, ByRef errorTxt As String) As System.Windows.Forms.DialogResult
        Dim errorMsg As String = _
        "An error occurred. You can e-mail the following information to Technical Support:" & ControlChars.CrLf & ControlChars.CrLf
        ' errorTxt is ByRef, so the caller reuses this text as the mail body.
        errorTxt = errorTxt & "Error: " & e.ToString()
        errorMsg = errorMsg & errorTxt & ControlChars.CrLf & ControlChars.CrLf & _
        "e-mail this information to Technical Support?"

        Return System.Windows.Forms.MessageBox.Show(errorMsg, "Application Error", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Stop)
    End Function
End Class
