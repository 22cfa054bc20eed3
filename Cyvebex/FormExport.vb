''' <summary>
''' Fills two option sets from the main window's current tree node and grid row, lets the user pick
''' a recipe set and an export format, then asks for a target file. Only when the save dialog
''' returns OK are the chosen set, format and path copied into the public fields and the form closed
''' with OK. Callers should therefore read ExportRecipe, ExportFormat and ExportFile only after
''' ShowDialog returns OK; Cancel leaves those fields untouched.
''' </summary>
Public Class FormExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These fields back the three Export properties and are written here only after a confirmed
    ''' export.
    ''' </summary>
    Public RecipeSet, RecipeFormat, FileName As String

#Region "Export Wizard - Form Events"

    Private Sub FormExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Scaling runs before the items are added, so the option sets are resized with the form.
        FormSize()

        '.. export set
        uosRecipes.ValueList.ValueListItems.Clear()

        ' The designer's recipe items were just cleared, so only the options added below appear.
        ' This code assumes the tree has an active node and the grid an active row.
        Dim mainForm As FormMain = MainForms.FormMain

        With mainForm

            ' The tree level picks the middle option. Level 0 offers only the selected recipe and
            ' all recipes, level 1 adds "Selected Group", and deeper levels add "Selected Type".
            ' The default value follows the same choice.
            Select Case .TreeRecipeType.ActiveNode.Level
                Case 0              '.. active recipe
                    uosRecipes.ValueList.ValueListItems.Add("Selected Recipe", "Selected Recipe: " & .gridRecipe.ActiveRow.Cells("Recipe").Text)
                    uosRecipes.ValueList.ValueListItems.Add("All Recipes", "All Recipes (" & .dvRecipe.Count & ")")
                    uosRecipes.Value = "All Recipes"
                Case 1              '.. recipe group
                    uosRecipes.ValueList.ValueListItems.Add("Selected Recipe", "Selected Recipe: " & .gridRecipe.ActiveRow.Cells("Recipe").Text)
                    ' The count is the grid's visible row count; for example, a group showing 12
                    ' rows reads "(12 recipes)".
                    uosRecipes.ValueList.ValueListItems.Add("Selected Group", "Selected Recipe Group: " & .TreeRecipeType.ActiveNode.Text & " (" _
                    & .gridRecipe.Rows.VisibleRowCount & " recipes)")
                    uosRecipes.ValueList.ValueListItems.Add("All Recipes", "All Recipes (" & .dvRecipe.Count & ")")
                    uosRecipes.Value = "Selected Group"
                Case Else              '.. category
                    uosRecipes.ValueList.ValueListItems.Add("Selected Recipe", "Selected Recipe: " & .gridRecipe.ActiveRow.Cells("Recipe").Text)
                    uosRecipes.ValueList.ValueListItems.Add("Selected Type", "Selected Recipe Type: " & .TreeRecipeType.ActiveNode.Text & " (" _
                    & .gridRecipe.Rows.VisibleRowCount & " recipes)")
                    uosRecipes.ValueList.ValueListItems.Add("All Recipes", "All Recipes (" & .dvRecipe.Count & ")")
                    uosRecipes.Value = "Selected Type"
            End Select

        End With

        '.. export format
        uosFormat.ValueList.ValueListItems.Clear()
        ' These data values are the strings btnExport_Click compares against and hands back
        ' through ExportFormat.
        uosFormat.ValueList.ValueListItems.Add("MM7 Normal", "Meal-Master 7.0 & 8.0 'Normal' format")
        uosFormat.ValueList.ValueListItems.Add("NB1 XML", "Recipe CyveBex 1.0 XML format")
        uosFormat.Value = "MM7 Normal"

        mainForm = Nothing

    End Sub

#End Region

#Region "Form Functions & Subs"

    Private Sub FormSize()
        ' Multiplies the designed size by the main form's factors; for example, a width of 512 at
        ' 1.25 becomes 640.
        Width = Width * MainForms.FormMain.FormScaleWidth
        Height = Height * MainForms.FormMain.FormScaleHeight
        CenterToScreen()
    End Sub

    Public Property ExportRecipe() As String
        Get
            Return RecipeSet
        End Get
        Set(ByVal Value As String)
            RecipeSet = Value
        End Set
    End Property

    Public Property ExportFormat() As String
        Get
            Return RecipeFormat
        End Get
        Set(ByVal Value As String)
            RecipeFormat = Value
        End Set
    End Property

    Public Property ExportFile() As String
        Get
            Return FileName
        End Get
        Set(ByVal Value As String)
            FileName = Value
        End Set
    End Property

#End Region

#Region "Form Controls - Click Events"

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Any failure to start the help viewer is swallowed, so the dialog stays usable.
            Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/reference/files_menu.htm")
        Catch
        End Try
    End Sub

    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click

        ' Any value other than "MM7 Normal" is treated as XML for the file filter and the default
        ' extension.
        If uosFormat.Value = "MM7 Normal" Then
            SaveFileDialog1.DefaultExt = ""
            SaveFileDialog1.Filter = "All files (*.*)|*.*"
            SaveFileDialog1.Title = "Export in Meal-Master format: select a file"
        Else
            SaveFileDialog1.DefaultExt = "xml"
            SaveFileDialog1.Filter = "XML files (*.xml)|*.xml"
            SaveFileDialog1.Title = "Export in Recipe CyveBex format: select a file"
        End If

        ' If the file pick is cancelled, the form stays open so the user can choose again.
        If SaveFileDialog1.ShowDialog(Me) = DialogResult.OK Then

            RecipeSet = uosRecipes.Value
            RecipeFormat = uosFormat.Value
            FileName = SaveFileDialog1.FileName

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

End Class
