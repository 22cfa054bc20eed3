''' <summary>
''' Lists the units the program knows, from Param_MMUnit: each unit with the Meal-Master code and
''' description that recipe import and export map it to.
''' </summary>
Public Class FormUnit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FormUnit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormSize()
        For Each unit As dsParameter.Param_MMUnitRow In MainForms.FormMain.dsParameter.Param_MMUnit.Rows
            lvwUnit.Items.Add(New ListViewItem(New String() {unit.NBUnit, unit.MMUnit, unit.MMDescr}))
        Next
    End Sub

    Private Sub FormSize()
        'Set the Form size based on screen resolution
        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight
        Me.CenterToScreen()
    End Sub
End Class
