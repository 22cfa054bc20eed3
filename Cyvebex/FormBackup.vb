Imports System.IO
Imports System.Windows.Forms

Public Class FormBackup

    Public Temp1, Temp2, Temp3, Temp4, Temp5
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormBackup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Scaling runs first, then A:, the first option item, is selected by default.
        FormSize()
        uosDrive.Value = "A:"
    End Sub

    Private Sub FormSize()
        'Set the Form size based on screen resolution
        '----------------------------

        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        ' Each side is multiplied by a factor from FormMain, so a width of 600 at 1.25 becomes
        ' 750; centering comes after so it uses the new size.
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight
        Me.CenterToScreen()

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/backup_your_data.htm")
        Catch
            Exit Sub
        End Try
    End Sub

    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackup.Click
        'If there is already an NBBACKUP.MDB, delete it.
        If File.Exists("NBBACKUP.MDB") Then
            ' File.Copy throws if the target already exists, so any old copy is deleted first;
            ' both paths resolve against the working directory.
            File.Delete("NBBACKUP.MDB")
        End If

        ' This copy is outside the Try, so a missing database throws here and the batch file never
        ' starts.
        File.Copy("CyveBex.mdb", "NBBACKUP.MDB")

        Try
            ' The argument is the drive plus the file name, e.g. "A:NBBACKUP.ZIP"; Process.Start
            ' does not wait, so the form closes while the batch runs.
            System.Diagnostics.Process.Start("backup_a.bat", uosDrive.Value + "NBBACKUP.ZIP")

        Catch ex As Exception
            MessageBox.Show("The backup could not be started: " & ex.Message, "Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Me.Close()
        Exit Sub
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
        Exit Sub
    End Sub
End Class
