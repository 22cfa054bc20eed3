''' <summary>
''' Edits three settings kept in the first row of the shared Param_General table on
''' MainForms.FormMain. The form holds no copy of its own.
''' </summary>
Public Class FormOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FormOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormSize()

        ' Modif 3.1
        chkSpell.Checked = MainForms.FormMain.dsParameter.Param_General.Rows(0).Item("SpellCheckOnSave")
        chkCompactDB.Checked = MainForms.FormMain.dsParameter.Param_General.Rows(0).Item("DBCompactOnClose")
        UMEShowToAddress.Value = MainForms.FormMain.dsParameter.Param_General.Rows(0).Item("showToAddress")
        ' End Modif

    End Sub

#Region " Form Sizing "
    ''' <summary>
    ''' Scales the designer size by the main form's factors before centring; for example, a width of
    ''' 440 times 1.25 gives 550.
    ''' </summary>
    Private Sub FormSize()
        Width = Width * MainForms.FormMain.FormScaleWidth
        Height = Height * MainForms.FormMain.FormScaleHeight
        CenterToScreen()
    End Sub
#End Region

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Any failure to start the help viewer is swallowed, so Help never raises an error.
            System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/reference/tools_menu.htm")
        Catch
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With MainForms.FormMain
            ' Modif 3.1
            .dsParameter.Param_General.Rows(0).Item("SpellCheckOnSave") = chkSpell.Checked
            .dsParameter.Param_General.Rows(0).Item("DBCompactOnClose") = chkCompactDB.Checked
            .dsParameter.Param_General.Rows(0).Item("showToAddress") = UMEShowToAddress.Value
            ' End Modif
            'Save
            Try
                ' AcceptChanges runs only after Update succeeds.
                .daParam_General.Update(.dsParameter, "Param_General")
                .dsParameter.Param_General.AcceptChanges()
            Catch 'corrupt database
                ' Any save error leads here. Whether or not the compact succeeds, End stops the
                ' whole application, so the lines after this block run only after a successful
                ' save.
                If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") = True Then
                    MessageBox.Show("Updating General Configuration Options." & Chr(13) & Chr(10) & "Database error. A repair was attempted. Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                Else
                    MessageBox.Show("Updating General Configuration Options." & Chr(13) & Chr(10) & "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
            End Try
        End With
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Edits reach the shared row only in btnOK_Click, so cancelling leaves it unchanged.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
