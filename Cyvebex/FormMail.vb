''' <summary>
''' The dialog reads its starting values from row 0 of FormMain.dvParam_Mail and reads its recipient
''' history from every row. After a successful send, btnSend_Click writes row 0 back and may append
''' a history row, so the next time the dialog opens it shows what was last used.
''' </summary>
Public Class FormMail

#Region " Dichiarazioni "

    ''' <summary>
    ''' All five are Object scratch slots shared across methods. Temp2 is the loop index in
    ''' RecipeTextGen and a found flag in btnSend_Click, and Temp1 holds an error message or a row
    ''' index there, so their meaning depends on which method last set them.
    ''' </summary>
    Public Temp1, Temp2, Temp3, Temp4, Temp5 As Object
    ''' <summary>
    ''' RecipeTextGen only ever appends to this text, so it must run once per form instance or the
    ''' recipe would appear twice in the message body.
    ''' </summary>
    Public aText As String = ""

#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region " Codice che gestisce la Form "

    ''' <summary>
    ''' The order matters. The recipe text is built first, and both combo lists are filled before
    ''' their Text is set from row 0, so the saved server and recipient show as the current values.
    ''' Row 0 of dvParam_Mail must exist, since it is indexed directly.
    ''' </summary>
    Private Sub FormMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim aMainForms As FormMain = MainForms.FormMain

        Cursor.Current = Cursors.WaitCursor
        FormSize()
        Call RecipeTextGen()
        Call ToAddressSearch()
        Call SMTPServerSearch()

        ' Row 0 holds the last sender, server and recipient. Rows that btnSend_Click adds later
        ' carry only a ToLog entry and leave these columns empty.
        UTEFromTxt.Text = aMainForms.dvParam_Mail(0)("FromAddress")
        UTEServerTxt.Text = aMainForms.dvParam_Mail(0)("MailServer")
        UTEToTxt.Text = aMainForms.dvParam_Mail(0)("ToAddress")
        UTESubjectTxt.Text = ""
        ' Two leading blank lines leave room for a personal note above the generated recipe.
        UTEMessageTxt.Text = vbCrLf & vbCrLf & aText

        aMainForms = Nothing

    End Sub

    ''' <summary>
    ''' The designer size is multiplied by the main form's scale factors, so a 600-pixel width with
    ''' a factor of 1.5 becomes 900. The form is then re-centred, because resizing after the
    ''' CenterScreen start position would leave it off centre.
    ''' </summary>
    Private Sub FormSize()
        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight
        CenterToScreen()

    End Sub

    ''' <summary>
    ''' Walks aPrint column by column. Row 0 of each column is the text and a nonzero row 5 ends the
    ''' current output line. xC is a small state machine: Main, NF, TF, VA and FN choose how each
    ''' entry is laid out, and marker texts switch between them.
    ''' </summary>
    Private Sub RecipeTextGen()
        Dim aMainForms As FormMain = MainForms.FormMain

        ' The title area uses a dash separator as wide as charsPerRow. The nutrition panel later
        ' swaps it for a 48-dash line.
        Dim j1 As Integer = aMainForms.charsPerRow
        Dim x1 As String = New String("-"c, j1) + vbCrLf
        Dim k, k2 As Integer
        Dim FirstLine As Boolean = True
        ' The nutrition panel is laid out in 48 columns, and right-aligned values are padded so
        ' they end at this column.
        k2 = 48
        Dim cRet, xC As String
        cRet = ""
        xC = "Main"

        For Temp2 = 0 To aMainForms.PrintPageTitle.GetUpperBound(0)
            aText += UCase(aMainForms.PrintPageTitle(Temp2)) + vbCrLf
        Next Temp2
        aText += x1

        Dim xV1 As String
        For Temp2 = 0 To aMainForms.aPrint.GetUpperBound(1)
            ' The section switch happens before the entry is formatted, so the marker entry itself
            ' is laid out by its new section. Vitamin A also writes a separator and restarts the
            ' column counter k at 1.
            Select Case aMainForms.aPrint(0, Temp2)
                Case "Nutrition Facts:"
                    xC = "NF" : x1 = New String("-"c, k2) + vbCrLf
                Case "Total Fat"
                    xC = "TF"

                Case "Vitamin A"
                    xC = "VA"

                    aText += x1
                    k = 1
            End Select
            ' InStr returns a position, so any nonzero match counts as True. The footnote section
            ' starts with a separator.
            If InStr(CStr(aMainForms.aPrint(0, Temp2)), "*Percent Daily Values") Then
                xC = "FN"
                aText += x1
            End If

            xV1 = xC
            Select Case xV1
                Case "Main"
                    ' Entries are joined with single spaces until a flagged entry flushes the
                    ' line, so "2", "cups" and "flour" with the flag on "flour" give "2 cups
                    ' flour".
                    If aMainForms.aPrint(0, Temp2) = "<<line>>" Then
                        aText += x1
                    Else
                        cRet = Trim(cRet + " " + aMainForms.aPrint(0, Temp2))
                        If aMainForms.aPrint(5, Temp2) <> 0 Then
                            aText += (cRet + vbCrLf)
                            cRet = ""
                        End If
                    End If

                Case "NF"
                    If aMainForms.aPrint(0, Temp2) = "<<line>>" Then
                        ' FirstLine stays True only until "Amount Per Serving" is seen and never
                        ' resets. After that, "<<line>>" entries are dropped in every later
                        ' section.
                        If FirstLine Then
                            aText += x1
                        End If
                    ElseIf InStr(CStr(aMainForms.aPrint(0, Temp2)), "Amount Per Serving") Then
                        FirstLine = False
                        aText += aMainForms.aPrint(0, Temp2) + vbCrLf
                        cRet = ""

                    ElseIf InStr(CStr(aMainForms.aPrint(0, Temp2)), "Calories from Fat") Then
                        ' Pads the pending label so the entry ends at column 48. For example,
                        ' "Calories 250" (12 chars) followed by "Calories from Fat 90" (20 chars)
                        ' pads to 28 and gives a 48-character line. Entries must be at most 48
                        ' characters, because PadRight rejects a negative width.
                        cRet = cRet.PadRight(k2 - Len(aMainForms.aPrint(0, Temp2)))
                        aText += cRet + aMainForms.aPrint(0, Temp2) + vbCrLf
                        cRet = ""

                    ElseIf InStr(CStr(aMainForms.aPrint(0, Temp2)), "% Daily Value*") Then
                        cRet = cRet.PadRight(k2 - Len(aMainForms.aPrint(0, Temp2)))
                        aText += cRet + aMainForms.aPrint(0, Temp2) + vbCrLf
                        cRet = ""
                    Else
                        cRet = Trim(cRet + " " + aMainForms.aPrint(0, Temp2))
                        If aMainForms.aPrint(5, Temp2) <> 0 Then
                            aText += (cRet + vbCrLf)
                            cRet = ""
                        End If
                    End If

                Case "TF"
                    If aMainForms.aPrint(0, Temp2) = "<<line>>" Then
                        If FirstLine Then
                            aText += x1
                        End If
                    ElseIf aMainForms.aPrint(5, Temp2) = 0 Then
                        cRet = Trim(cRet + " " + aMainForms.aPrint(0, Temp2))
                    Else
                        cRet = cRet.PadRight(k2 - Len(aMainForms.aPrint(0, Temp2)))
                        aText += cRet + aMainForms.aPrint(0, Temp2) + vbCrLf
                        cRet = ""
                    End If

                Case "VA"
                    If aMainForms.aPrint(0, Temp2) = "<<line>>" Then
                        If FirstLine Then
                            aText += x1
                        End If
                    Else
                        ' k cycles through five entries per line. The second entry ends at column
                        ' 18 (48*6/16), the third starts at 21, the fourth at 24, and the fifth
                        ' ends at 48; then k is reset to 0 and the increment makes it 1. The
                        ' Double widths are converted to Integer.
                        If k = 1 Then
                            cRet = aMainForms.aPrint(0, Temp2)
                        ElseIf k = 2 Then
                            cRet = cRet.PadRight(k2 * 6 / 16 - Len(aMainForms.aPrint(0, Temp2)))
                            cRet = cRet + aMainForms.aPrint(0, Temp2)
                        ElseIf k = 3 Then
                            cRet = cRet.PadRight(k2 * 7 / 16)
                            cRet = cRet + aMainForms.aPrint(0, Temp2)
                        ElseIf k = 4 Then
                            cRet = cRet.PadRight(k2 * 8 / 16)
                            cRet = cRet + aMainForms.aPrint(0, Temp2)
                        Else
                            cRet = cRet.PadRight(k2 - Len(aMainForms.aPrint(0, Temp2)))
                            aText += cRet + aMainForms.aPrint(0, Temp2) + vbCrLf
                            k = 0
                        End If
                        k += 1
                    End If

                Case "FN"
                    If aMainForms.aPrint(0, Temp2) = "<<line>>" Then
                        If FirstLine Then
                            aText += x1
                        End If
                    Else
                        ' Footnote lines are copied verbatim, one per entry.
                        aText += (aMainForms.aPrint(0, Temp2) + vbCrLf)
                    End If
            End Select
        Next Temp2

        aMainForms = Nothing
    End Sub

    ''' <summary>
    ''' Scans rows from last to first, so the newest recipients are listed first, and uses j as each
    ''' item's value. The limit check runs after every row, so with showToAddress at 0 the loop
    ''' still examines one row and may add it.
    ''' </summary>
    Private Sub ToAddressSearch()
        Dim aMainForms As FormMain = MainForms.FormMain
        Dim i, j As Integer
        j = 0
        For i = aMainForms.dvParam_Mail.Count - 1 To 0 Step -1
            If aMainForms.dvParam_Mail(i)("ToLog") <> "" Then
                UTEToTxt.Items.Add(j, aMainForms.dvParam_Mail(i)("ToLog"))
                j += 1
            End If
            If j >= aMainForms.dsParameter.Param_General.Rows(0)("showToAddress") Then
                Exit For
            End If
        Next i

        aMainForms = Nothing

    End Sub

    ''' <summary>
    ''' Seeds the list with the saved server, if any, and "localhost". It then reads the "SMTP
    ''' Server" value of accounts 1 to 20 under two current-user account roots and adds each trimmed
    ''' value not already listed. j always holds the last item index, so the duplicate check covers
    ''' the whole list.
    ''' </summary>
    Private Sub SMTPServerSearch()
        ' variabili
        Dim KeyValue As String
        Dim recValue As String
        Dim xyz, j, i, k As Integer
        Dim SearchNewPop As Boolean
        Dim SMTPServer(3) As String

        Dim aMainForms As FormMain = MainForms.FormMain

        If aMainForms.dvParam_Mail(0)("MailServer") = "" Then
            UTEServerTxt.Items.Add(0, "localhost")
            j = 0
        Else
            UTEServerTxt.Items.Add(0, CStr(aMainForms.dvParam_Mail(0)("MailServer")))
            UTEServerTxt.Items.Add(1, "localhost")
            j = 1
        End If

        SMTPServer(0) = "Software\Microsoft\Internet Account Manager\Accounts\"
        SMTPServer(1) = "Software\Microsoft\Office\Outlook\OMI Account Manager\Accounts\"

        For i = 0 To 1
            For xyz = 1 To 20
                ' ciclo for xyz per visualizzare tutti gli account SMTP
                ' si deve cambiare ".PadLeft(8, "0"c)" a  ".PadLeft(4, "0"c)" se usi OE4
                KeyValue = SMTPServer(i) & CStr(xyz).PadLeft(8, "0"c)
                recValue = General_Function_Library.RegValueRead(Microsoft.Win32.RegistryHive.CurrentUser, KeyValue, "SMTP Server", "")
                ' Accounts with an empty or missing value are skipped.
                If recValue <> "" Then
                    SearchNewPop = False
                    For k = 0 To j
                        If recValue.Trim = UTEServerTxt.Items(k).ToString Then
                            SearchNewPop = True
                            Exit For
                        End If
                    Next k
                    If Not SearchNewPop Then
                        j += 1
                        UTEServerTxt.Items.Add(j, recValue.Trim)
                    End If
                End If
            Next xyz
        Next i
        aMainForms = Nothing
    End Sub

    ' compaginare input
    Private Sub UTEFromTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEFromTxt.KeyPress
        ' Enter moves focus to the next field by sending Tab. The multiline message box is left
        ' out, so Enter there still starts a new line.
        If e.KeyChar = Chr(Keys.Return) Then
            SendKeys.Send(Chr(Keys.Tab))
        End If
    End Sub

    ' compaginare input
    Private Sub UTEServerTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UTEServerTxt.KeyDown
        ' The combo editors catch Enter on KeyDown, while the plain text editors compare KeyChar
        ' on KeyPress.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send(Chr(Keys.Tab))
        End If
    End Sub

    ' compaginare input
    Private Sub UTEToTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UTEToTxt.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send(Chr(Keys.Tab))
        End If
    End Sub

    ' compaginare input
    Private Sub UTESubjectTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTESubjectTxt.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then
            SendKeys.Send(Chr(Keys.Tab))
        End If
    End Sub

#End Region


    ' Bottone Help
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Opens the topic in the compiled help file through hh.exe. Any failure to start it is
            ' swallowed so the dialog keeps working.
            Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/e_mail_recipes.htm")
        Catch
        End Try

    End Sub

    ' Bottone Send
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Dim result As Integer
        Dim smtptest As RaltaNex.Net.Smtp
        Dim drNew As DataRow

        ' Checks run in the order from, to, subject, message. Each failure focuses the offending
        ' field and returns before any network work starts.
        If Not (General_Function_Library.ValidEmail(UTEFromTxt.Text.Trim)) Then
            UTEFromTxt.Focus()
            MessageBox.Show( _
              "Not a valid e-mail address. Please type your e-mail address.", _
              MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, _
              MessageBoxIcon.Information)
            Exit Sub
        End If
        If Not (General_Function_Library.ValidEmail(UTEToTxt.Text.Trim)) Then
            UTEToTxt.Focus()
            MessageBox.Show( _
              "Not a valid e-mail address. Please type an e-mail destination address.", _
              MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, _
              MessageBoxIcon.Information)
            Exit Sub
        End If

        If UTESubjectTxt.Text.Trim = "" Then
            UTESubjectTxt.Focus()
            MessageBox.Show( _
              "Please type a subject.", _
              MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, _
              MessageBoxIcon.Information)
            Exit Sub
        End If

        If UTEMessageTxt.Text.Trim = "" Then
            UTEMessageTxt.Focus()
            MessageBox.Show( _
              "Please type a message.", _
              MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, _
              MessageBoxIcon.Information)
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        smtptest = New RaltaNex.Net.Smtp
        smtptest.PortNumber = 25
        ' The port is fixed at 25. Any nonzero result counts as failure and is shown through
        ' MailError.
        result = smtptest.Connect(UTEServerTxt.Text.Trim)
        If result Then
            Temp1 = "Error connecting to Mail Server:" & vbCrLf & MailError(result)
            MessageBox.Show(CStr(Temp1), "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        smtptest.MessageTypeValue = RaltaNex.Net.SmtpMessageType.PlainText
        smtptest.PriorityValue = RaltaNex.Net.SmtpPriority.Normal
        ' The body is passed untrimmed so its leading blank lines survive, while the addresses and
        ' subject are trimmed.
        result = smtptest.SendMail(UTEToTxt.Text.Trim, UTEFromTxt.Text.Trim, UTESubjectTxt.Text.Trim, UTEMessageTxt.Text)
        If result Then
            Temp1 = "Error sending E-Mail:" & vbCrLf & MailError(result)
            MessageBox.Show(CStr(Temp1), "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A send failure disconnects before returning. A connect failure returns without
            ' disconnecting.
            result = smtptest.Disconnect()
            Exit Sub
        End If

        result = smtptest.Disconnect()

        Try
            With MainForms.FormMain
                ' Row 0 stores the fields as typed, untrimmed, even though the trimmed values were
                ' used for sending.
                .dvParam_Mail(0)("FromAddress") = UTEFromTxt.Text
                .dvParam_Mail(0)("MailServer") = UTEServerTxt.Text
                .dvParam_Mail(0)("ToAddress") = UTEToTxt.Text

                ' The first recipient fills row 0's empty ToLog. Later recipients are matched
                ' against every row's ToLog and added as a new row only if absent, which keeps the
                ' history free of exact duplicates.
                If .dvParam_Mail(0)("ToLog") = "" Then
                    .dvParam_Mail(0)("ToLog") = UTEToTxt.Text

                Else
                    Temp2 = False
                    For Temp1 = 0 To .dvParam_Mail.Count - 1
                        If (.dvParam_Mail(CInt(Temp1))("ToLog") = .dvParam_Mail(0)("ToAddress")) Then
                            Temp2 = True
                            Exit For
                        End If
                    Next Temp1
                    If Not (Temp2) Then
                        drNew = .dsParameter.Param_Mail.NewRow
                        ' LogNum takes the current row count, so with rows 0 to 2 the new row gets
                        ' 3.
                        drNew("LogNum") = .dvParam_Mail.Count        'Code
                        drNew("FromAddress") = ""
                        drNew("MailServer") = ""
                        drNew("ToAddress") = ""
                        drNew("ToLog") = .dvParam_Mail(0)("ToAddress")
                        .dsParameter.Param_Mail.Rows.Add(drNew)
                    End If
                End If

                ' Writes the changed rows back to the database, then marks the table unchanged.
                .daParam_Mail.Update(.dsParameter, "Param_Mail")


                .dsParameter.Param_Mail.AcceptChanges()
            End With
        Catch


            ' The mail has already gone out at this point. Any failure while saving attempts a
            ' compact into a temporary database, reports the result, and the End statement then
            ' terminates the whole application.
            If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                MessageBox.Show("Updating Mail Parameters." & vbCrLf & "Database error. A repair was attempted. Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Updating Mail Parameters." & vbCrLf & "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End
        End Try

        ' A successful send closes with Cancel, just as btnCancel does, so callers cannot use
        ' DialogResult to tell them apart.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    ' codice d'errore
    Public Function MailError(ByVal errCode As Integer) As String

        ' Maps the SMTP component's result codes to readable messages. Codes 1, 17 and 21 share
        ' the same text, and any unlisted code comes back as its number, so 99 returns "99".
        Select Case errCode
            Case -1
                Return "Evaluation version expired."
            Case 1
                Return "Socket Creation Failed."
            Case 2
                Return "Failed to Cancel blocking Call."
            Case 3
                ' Code 3 adds a short list of likely causes because connection failures are
                ' usually the user's server setting or network.
                Dim x As String = "Connection Failed." & vbCrLf & vbCrLf
                x += "Some possible causes:" & vbCrLf
                x += "- Mail Server is not valid" & vbCrLf
                x += "- Mail Server is not available" & vbCrLf
                x += "- You don't have access to the Internet"
                Return x
            Case 4
                Return "HELO Command Failed. (Your Mail Server does not accept the 'From' address)"
            Case 5
                Return "Bad File or Bad Path."
            Case 6
                Return "Mail Command Failed."
            Case 7
                Return "RCPT Command Failed."
            Case 8
                Return "Data Command Failed."
            Case 9
                Return "Failed to Clear Attachments."
            Case 10
                Return "Quit Command Failed."
            Case 11
                Return "Header Already Exists."
            Case 12
                Return "Deleting Non Existing Header."
            Case 13
                Return "Access denied to Delete File."
            Case 14
                Return "Required Input Empty."
            Case 15
                Return "Memory Exception."
            Case 16
                Return "Invalid Input."
            Case 17
                Return "Socket Creation Failed."
            Case 18
                Return "Not Yet Connected."
            Case 19
                Return "Failed to Get current Item."
            Case 20
                Return "Invalid Email Input."
            Case 21
                Return "Socket Creation Failed."
            Case 22
                Return "Auth Command Failed."
            Case 23
                Return "Failed to rename file."
            Case 24
                Return "Authentication Information Not Set."
            Case 25
                Return "Message Body not Set."
            Case 26
                Return "Disposition List not Set correctly."
            Case 27
                Return "Socket error."
            Case Else
                Return errCode.ToString
        End Select

    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without touching the saved mail parameters.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
