Imports System.IO

''' <summary>
''' The counterpart of FormBackup: the chosen backup copy of the database becomes NBBACKUP.MDB in
''' the working folder, with the marker RESTORE.ZZZ, and the program ends at once, so that
''' FormMain_Closing does not delete the pair. RestoreCheck swaps the backup in at the next start.
''' </summary>
Public Class FormRestore

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormRestore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormSize()
    End Sub

    Private Sub FormSize()
        'Set the Form size based on screen resolution
        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight
        Me.CenterToScreen()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        If OpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            txtBackup.Text = OpenFileDialog1.FileName
            btnRestore.Enabled = True
        End If
    End Sub

    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Try
            ' A backup left in the working folder by FormBackup is already in place.
            If String.Compare(Path.GetFullPath(txtBackup.Text), Path.GetFullPath("NBBACKUP.MDB"), True) <> 0 Then
                File.Copy(txtBackup.Text, "NBBACKUP.MDB", True)
            End If
            File.Create("RESTORE.ZZZ").Close()
        Catch ex As Exception
            MessageBox.Show("The backup could not be copied." & vbNewLine & ex.Message, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        MessageBox.Show("Your Recipes will be restored from the backup the next time Recipe CyveBex starts." & vbNewLine & "Recipe CyveBex will now close. Please start it again.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
