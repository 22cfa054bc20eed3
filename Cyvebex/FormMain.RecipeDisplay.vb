Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinGrid
Imports RaltaNex.Net.Mail
Imports System.ComponentModel

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Syncs each recipe command between the recipe toolbar (utmRecipe) and the main menu
    ''' (utmMainMenu), whose keys differ for some commands (for example "Copy" and "CopyRecipe",
    ''' "Search" and "SearchWhat"). With no visible recipe rows, only New stays enabled and the
    ''' other tooltips are cleared; otherwise every command is enabled and given its tooltip. Export
    ''' exists only on the main menu, so only its menu entry is toggled.
    ''' </summary>
    Private Sub tlbrRecipeDisplay()
        ' VisibleRowCount counts only rows the grid shows, so this branch also runs when rows
        ' exist but none are visible.
        If gridRecipe.Rows.VisibleRowCount = 0 Then
            With Me.utmRecipe
                .Tools.Item("New").SharedProps.ToolTipText = "Add a New Recipe"
                .Tools.Item("New").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("NewRecipe").SharedProps.Enabled = True
                .Tools.Item("Copy").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Copy").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("CopyRecipe").SharedProps.Enabled = False
                .Tools.Item("Edit").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Edit").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("EditRecipe2").SharedProps.Enabled = False
                .Tools.Item("Delete").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Delete").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("DeleteRecipe").SharedProps.Enabled = False

                .Tools.Item("Print Preview").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Print Preview").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("Print Preview").SharedProps.Enabled = False
                .Tools.Item("Print").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Print").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("Print").SharedProps.Enabled = False
                .Tools.Item("E-Mail").SharedProps.ToolTipText = String.Empty
                .Tools.Item("E-Mail").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("E-Mail").SharedProps.Enabled = False

                .Tools.Item("Search").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Search").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("SearchWhat").SharedProps.Enabled = False
                .Tools.Item("Search Next").SharedProps.ToolTipText = String.Empty
                .Tools.Item("Search Next").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("SearchNext").SharedProps.Enabled = False
                utmMainMenu.Tools.Item("Export").SharedProps.Enabled = False
            End With
        Else
            ' At least one recipe row is visible, so every command that acts on the selected
            ' recipe can be offered.
            With Me.utmRecipe
                .Tools.Item("New").SharedProps.ToolTipText = "Add a New Recipe"
                .Tools.Item("New").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("NewRecipe").SharedProps.Enabled = True
                .Tools.Item("Copy").SharedProps.ToolTipText = "Make a Copy of the Selected Recipe (you can modify it without affecting the original recipe)"
                .Tools.Item("Copy").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("CopyRecipe").SharedProps.Enabled = True
                .Tools.Item("Edit").SharedProps.ToolTipText = "Edit the Selected Recipe"
                .Tools.Item("Edit").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("EditRecipe2").SharedProps.Enabled = True
                .Tools.Item("Delete").SharedProps.ToolTipText = "Delete the Selected Recipe"
                .Tools.Item("Delete").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("DeleteRecipe").SharedProps.Enabled = True

                .Tools.Item("Print Preview").SharedProps.ToolTipText = "Preview Print of Selected Recipe..."
                .Tools.Item("Print Preview").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("Print Preview").SharedProps.Enabled = True
                .Tools.Item("Print").SharedProps.ToolTipText = "Print Selected Recipe..."
                .Tools.Item("Print").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("Print").SharedProps.Enabled = True
                .Tools.Item("E-Mail").SharedProps.ToolTipText = "E-Mail Selected Recipe to a friend..."
                .Tools.Item("E-Mail").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("E-Mail").SharedProps.Enabled = True

                .Tools.Item("Search").SharedProps.ToolTipText = "Search your Recipes..."
                .Tools.Item("Search").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("SearchWhat").SharedProps.Enabled = True
                .Tools.Item("Search Next").SharedProps.ToolTipText = "Repeat Last Search"
                .Tools.Item("Search Next").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("SearchNext").SharedProps.Enabled = True
                utmMainMenu.Tools.Item("Export").SharedProps.Enabled = True
            End With
        End If
    End Sub
    ''' <summary>
    ''' One tooltip is set on the whole grid and its text is swapped as the mouse enters each
    ''' element. Headers get the sort hint and the column split box gets the split hint. Any other
    ''' element clears the text, so a stale hint never lingers.
    ''' </summary>
    Private Sub gridRecipe_MouseEnterElement(ByVal sender As Object, ByVal e As Infragistics.Win.UIElementEventArgs) Handles gridRecipe.MouseEnterElement
        If TypeOf e.Element.SelectableItem Is Infragistics.Win.UltraWinGrid.ColumnHeader Then
            ToolTip1.SetToolTip(sender, "Click on Any Column Header to Sort")
        ElseIf TypeOf e.Element Is Infragistics.Win.UltraWinGrid.ColSplitBoxUIElement Then
            ToolTip1.SetToolTip(sender, "Drag this Button to Split the Recipe List in Two")
        Else
            ToolTip1.SetToolTip(sender, String.Empty)
        End If
    End Sub
    ''' <summary>
    ''' Keeps the active recipe in view after re-sorting moves it. Any exception from the scroll
    ''' call is swallowed, so a sort never raises an error from this handler.
    ''' </summary>
    Private Sub gridRecipe_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles gridRecipe.AfterSortChange
        Try
            Me.gridRecipe.ActiveRowScrollRegion.ScrollRowIntoView(Me.gridRecipe.ActiveRow)
        Catch
        End Try
    End Sub
    Private Sub gridRecipe_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles gridRecipe.BeforeRowsDeleted
        ' Turns off the grid's built-in confirmation prompt when rows are deleted.
        e.DisplayPromptMsg = False
    End Sub
    ''' <summary>
    ''' Rebuilds the per-serving nutrient totals stored on the recipe's row in dvRecipe. Each
    ''' dvNutrient row names a total column ("Field") and a flag column ("AvailableField"). Each
    ''' ingredient adds Quantity * Gm_Weight * value / 100, divided by Servings. For example, with
    ''' Quantity 2, Gm_Weight 50, 10 per 100 g and 4 servings, the ingredient adds 2 * 50 * 10 / 100
    ''' / 4 = 2.5. A nutrient's flag ends True only if every food-linked ingredient supplied a value
    ''' for it.
    ''' </summary>
    Private Sub NutrientCalc(ByVal mRecipe_Cod As Integer)
        'this recalculates the values of the nutrient grid for a particular recipe.  Works by looking at each ingredient.
        Dim N, I, AddTo As Object
        Dim mIngredientRows() As System.Data.DataRowView
        ' Find returns the row index for the sort key of dvRecipe, or -1 when no row has this
        ' recipe code.
        Dim RecipeIndex As Object = dvRecipe.Find(mRecipe_Cod)
        If RecipeIndex <> -1 Then 'Check to be sure we aren't recalculating nutrients for a new record. 
            For N = 0 To dvNutrient.Count - 1
                ' Both columns are reset so totals are rebuilt from scratch and no flag carries
                ' over from an earlier calculation.
                dvRecipe(RecipeIndex).Item(dvNutrient(N)("Field")) = DBNull.Value
                dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField")) = DBNull.Value
            Next
            ' FindRows matches on the sort key of dvIngredientFood and returns an empty array when
            ' the recipe has no ingredients; GetUpperBound(0) is then -1.
            mIngredientRows = dvIngredientFood.FindRows(mRecipe_Cod)
            If mIngredientRows.GetUpperBound(0) <> -1 Then
                For I = 0 To mIngredientRows.GetUpperBound(0)
                    ' Ingredients with a null or zero Food_Code are skipped entirely. They neither
                    ' add to any total nor change any flag.
                    If Not IsDBNull(mIngredientRows(I).Item("Food_Code")) Then
                        If mIngredientRows(I).Item("Food_Code") <> 0 Then
                            For N = 0 To dvNutrient.Count - 1
                                If IsDBNull(mIngredientRows(I).Item(dvNutrient(N)("Field"))) Then
                                    'don't totalize this nutrient because we don't have enough information
                                    dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField")) = False
                                Else
                                    'calculate nutrient value.  note that zero nutrient values will total everytime.
                                    AddTo = mIngredientRows(I).Item("Quantity") * mIngredientRows(I).Item("Gm_Weight") * mIngredientRows(I).Item(dvNutrient(N)("Field")) / 100
                                    ' With zero servings the division is skipped, so the stored
                                    ' value is the whole-recipe total rather than a per-serving
                                    ' one.
                                    If dvRecipe(RecipeIndex).Item("Servings") <> 0 Then
                                        AddTo = AddTo / dvRecipe(RecipeIndex).Item("Servings")
                                    End If
                                    'old database may have had null nutrient values lead to nulls when adding ingredients.
                                    If IsDBNull(dvRecipe(RecipeIndex).Item(dvNutrient(N)("Field"))) Then
                                        ' The reset above also leaves the total as DBNull, so the
                                        ' first contributing ingredient needs this zero to add
                                        ' onto.
                                        dvRecipe(RecipeIndex).Item(dvNutrient(N)("Field")) = 0
                                    End If
                                    dvRecipe(RecipeIndex).Item(dvNutrient(N)("Field")) += AddTo
                                    ' The flag is set True only while it is still unset. A False
                                    ' written by an earlier ingredient that lacked this nutrient
                                    ' therefore stays False.
                                    If IsDBNull(dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField"))) Then
                                        dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField")) = True
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            ' Nutrients that no food-linked ingredient touched, including every nutrient when
            ' there are no ingredients, are marked unavailable instead of left null.
            For N = 0 To dvNutrient.Count - 1
                If IsDBNull(dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField"))) Then dvRecipe(RecipeIndex).Item(dvNutrient(N)("AvailableField")) = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Activating a recipe row refreshes every detail pane from that row, in this order.
    ''' </summary>
    Private Sub gridRecipe_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridRecipe.AfterRowActivate
        DisplayGeneralData()
        DisplayIngredients()
        DisplayNutritionFacts()
        DisplayPreparation()
    End Sub
    ''' <summary>
    ''' Fills the general-information labels from the active row, or blanks them all when no rows
    ''' are visible. Groups and types come from every dvRecipe_Type_Res row with the active recipe's
    ''' code, one line each, so the two labels line up line by line. For example, rows (Dessert,
    ''' Cake) and (Holiday, "(None)") give the groups "Dessert", "Holiday" and the types "Cake" and
    ''' an empty line.
    ''' </summary>
    Private Sub DisplayGeneralData()
        If gridRecipe.Rows.VisibleRowCount = 0 Then
            Me.lblGeneralRecipeVal.Text = ""
            Me.lblGeneralCommentVal.Text = ""
            Me.lblGeneralPrepTimeVal.Text = ""
            Me.lblGeneralCookTimeVal.Text = ""
            Me.lblGeneralSourceVal.Text = ""
            Me.lblGeneralRecipeGrpVal.Text = ""
            Me.lblGeneralRecipeTypVal.Text = ""
        Else
            ' Relies on the grid having an active row whenever at least one row is visible.
            Me.lblGeneralRecipeVal.Text = gridRecipe.ActiveRow.Cells("Recipe").Text
            Me.lblGeneralCommentVal.Text = gridRecipe.ActiveRow.Cells("Comment").Text
            Me.lblGeneralPrepTimeVal.Text = gridRecipe.ActiveRow.Cells("Prep_Time").Text
            Me.lblGeneralCookTimeVal.Text = gridRecipe.ActiveRow.Cells("Cook_Time").Text
            Me.lblGeneralSourceVal.Text = gridRecipe.ActiveRow.Cells("Source").Text

            ' Both labels are cleared first because the loop below only appends to them.
            Me.lblGeneralRecipeGrpVal.Text = ""
            Me.lblGeneralRecipeTypVal.Text = ""
            ' Temp1, the form-level Object field, serves as the loop index. Every row of
            ' dvRecipe_Type_Res is scanned, not just this recipe's rows.
            For Temp1 = 0 To dvRecipe_Type_Res.Count - 1
                If dvRecipe_Type_Res(Temp1)("Recipe_Cod") = gridRecipe.ActiveRow.Cells("Recipe_Cod").Value Then
                    Me.lblGeneralRecipeGrpVal.Text += dvRecipe_Type_Res(Temp1)("Recipe_Grp") + vbNewLine
                    ' A "(None)" type still emits an empty line, which keeps each type aligned
                    ' with its group on the same line.
                    If dvRecipe_Type_Res(Temp1)("Recipe_Typ") = "(None)" Then
                        Me.lblGeneralRecipeTypVal.Text += vbNewLine
                    Else
                        Me.lblGeneralRecipeTypVal.Text += dvRecipe_Type_Res(Temp1)("Recipe_Typ") + vbNewLine
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows the ingredient text and the scaling controls for the active recipe, or blanks and
    ''' hides them when no rows are visible. The wording depends on whether the saved Scaled value
    ''' differs from the original Servings.
    ''' </summary>
    Private Sub DisplayIngredients()
        If gridRecipe.Rows.VisibleRowCount = 0 Then
            Me.lblIngredients1.Text = ""
            Me.lblIngredients2.Text = ""
            Me.UMEIngredientsScale.Visible = False
            Me.lblIngredients3.Text = ""
            Me.btnIngredientScaleNow.Visible = False
            Me.UTEIngredients.Text = ""
        Else
            'Set status line for group.
            If gridRecipe.ActiveRow.Cells("Servings").Value = gridRecipe.ActiveRow.Cells("Scaled").Value Then
                Me.lblIngredients1.Text = "Recipe makes " & gridRecipe.ActiveRow.Cells("Servings").Text & " servings."
                Me.lblIngredients2.Text = "Scale Recipe to"
            Else
                Me.lblIngredients1.Text = "Original Recipe makes " & gridRecipe.ActiveRow.Cells("Servings").Text & " servings."
                Me.lblIngredients2.Text = "Recipe Scaled to"
            End If
            Me.UMEIngredientsScale.Visible = True
            ' The box starts at the saved Scaled value. That value is then passed below as the
            ' target serving count for the ingredient text.
            Me.UMEIngredientsScale.Value = gridRecipe.ActiveRow.Cells("Scaled").Value
            ' A space prompt character leaves unfilled positions of the mask blank rather than
            ' showing the default prompt.
            Me.UMEIngredientsScale.PromptChar = Chr(32)
            Me.lblIngredients3.Text = "servings."
            Me.btnIngredientScaleNow.Visible = True
            ' The ingredient text is built from the recipe code, the original serving count and
            ' the value now in the scale box.
            Me.UTEIngredients.Text = IngredientToText(gridRecipe.ActiveRow.Cells("Recipe_Cod").Value, gridRecipe.ActiveRow.Cells("Servings").Value, UMEIngredientsScale.Value)
            ' An empty result means there is nothing to scale. The scaling controls are hidden
            ' again and the text box shows guidance instead.
            If UTEIngredients.Text = "" Then
                Me.lblIngredients1.Text = ""
                Me.lblIngredients2.Text = ""
                Me.UMEIngredientsScale.Visible = False
                Me.lblIngredients3.Text = ""
                Me.btnIngredientScaleNow.Visible = False
                UTEIngredients.Text = "No ingredients defined for this Recipe. Press the Edit button to define ingredients."
            End If
        End If
    End Sub

End Class
