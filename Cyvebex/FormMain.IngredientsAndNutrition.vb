Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one line per ingredient of mRecipe_Cod, in Ingred_Num order, with CrLf between lines
    ''' and none after the last. If mServings is 0 every quantity is blank. If mServings equals
    ''' mScaled the stored Fraction text is used. Otherwise Quantity*mScaled/mServings is passed to
    ''' BestFraction, so Quantity 2 with servings 4 and scale 6 passes 3.
    ''' </summary>
    Function IngredientToText(ByVal mRecipe_Cod As Integer, ByVal mServings As Integer, ByVal mScaled As Integer) As String

        Dim tItemCount As Integer        'item counter
        Dim tStr As String               'the formatted text string
        Dim tIngredRows() As DataRowView 'the query defining the print items
        Dim tQuant As String
        tStr = ""
        ' FindRows searches on the current sort key, so the view is sorted by Recipe_Cod alone for
        ' the lookup and then given back its two-column sort.
        dvIngredient.Sort = "Recipe_Cod"
        tIngredRows = dvIngredient.FindRows(New Object() {mRecipe_Cod})
        dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"
        ' No matching rows gives an upper bound of -1, and the function then returns an empty
        ' string.
        If Not tIngredRows.GetUpperBound(0) = -1 Then
            ' The rows are sorted by Ingred_Num, so the output order follows Ingred_Num and not the
            ' view's sort, even when the numbers have gaps.
            System.Array.Sort(tIngredRows, New FormNutrDetails.IngredNumComparer)
            For tItemCount = 0 To tIngredRows.GetUpperBound(0)
                Dim tInx As Integer = tItemCount
                If mServings = 0 Then
                    tQuant = ""
                ElseIf mServings = mScaled Then
                    tQuant = tIngredRows(tInx)("Fraction")
                ElseIf tIngredRows(tInx)("Fraction") = "" Then
                    tQuant = ""
                Else
                    tQuant = General_Function_Library.BestFraction(tIngredRows(tInx)("Quantity") * mScaled / mServings)
                End If
                ' Rows with Food_Code 0 start with "**" instead of three spaces, so both kinds of
                ' line begin at the same column.
                If tIngredRows(tInx)("Food_Code") = 0 Then
                    tStr = tStr + ("**" + tQuant + " " + tIngredRows(tInx)("Unit") + " " + tIngredRows(tInx)("Food_Descr"))
                Else
                    tStr = tStr + ("   " + tQuant + " " + tIngredRows(tInx)("Unit") + " " + tIngredRows(tInx)("Food_Descr"))
                End If
                If tItemCount <> tIngredRows.GetUpperBound(0) Then tStr = tStr + ControlChars.CrLf
            Next
        End If
        IngredientToText = tStr
    End Function

    ''' <summary>
    ''' Writes the masked edit value into the active row's Scaled cell and commits it to dsRecipe
    ''' through UpdateData. It then sends the change to the database through daRecipe. The Validated
    ''' and Enter-key handlers also call this method.
    ''' </summary>
    Private Sub btnIngredientScaleNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIngredientScaleNow.Click
        Cursor.Current = Cursors.WaitCursor
        gridRecipe.ActiveRow.Cells("Scaled").Value = UMEIngredientsScale.Value
        gridRecipe.UpdateData()
        ' Temp2 stays False if no active row index can be read, and the reselection after the save
        ' is then skipped.
        Temp2 = False
        Try
            Temp1 = gridRecipe.ActiveRow.Index
            Temp2 = True
        Catch
        End Try
        Try
            daRecipe.Update(dsRecipe, "Recipe")
            ' Once the adapter update succeeds, AcceptChanges marks the Recipe rows unchanged, so
            ' later updates do not resend this edit.
            dsRecipe.Recipe.AcceptChanges()
        Catch
            ' Any save failure leads to an attempt to compact CyveBex.mdb through TempDB.mdb,
            ' and the message reports whether it succeeded. End then stops the process, so nothing
            ' after the Try runs.
            If General_Function_Library.DatabaseCompact("CyveBex.mdb", "TempDB.mdb") Then
                MessageBox.Show("Updating Recipe Scale." + ControlChars.CrLf + _
                    "Database error. A repair was attempted. " + _
                    "Please re-run the software.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("Updating Recipe Scale." + ControlChars.CrLf + _
                    "Database error could not be fixed.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            End
        End Try
        ' Reactivates the row at the captured index before DisplayIngredients redraws from the
        ' active row.
        If CBool(Temp2) Then gridRecipe.ActiveRow = gridRecipe.Rows(CInt(Temp1))
        DisplayIngredients()
    End Sub

    ''' <summary>
    ''' Validated fires each time focus leaves the editor, so the scale is saved even when it is
    ''' unchanged. Pressing Enter and then leaving the editor saves twice.
    ''' </summary>
    Private Sub UMEIngredientsScale_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UMEIngredientsScale.Validated
        btnIngredientScaleNow_Click(sender, e)
    End Sub

    Private Sub UMEIngredientsScale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UMEIngredientsScale.KeyPress
        If e.KeyChar = ControlChars.Cr Then btnIngredientScaleNow_Click(sender, e)
    End Sub

    ''' <summary>
    ''' When no rows are visible, every label is cleared, because the Format functions read
    ''' gridRecipe.ActiveRow. Otherwise each label gets the dvNutrient entry at its position number,
    ''' and the vitamin and mineral labels show only a percent.
    ''' </summary>
    Private Sub DisplayNutritionFacts()
        If gridRecipe.Rows.VisibleRowCount = 0 Then
            lblNFCaloriesVal.Text = ""
            lblNFCaloriesFromFatVal.Text = ""
            lblNFTotalFatVal.Text = ""
            lblNFTotalFatDVal.Text = ""
            lblNFSaturatedFatVal.Text = ""
            lblNFSaturatedFatDVal.Text = ""
            lblNFCholesterolVal.Text = ""
            lblNFCholesterolDVal.Text = ""
            lblNFSodiumVal.Text = ""
            lblNFSodiumDVal.Text = ""
            lblNFPotassiumVal.Text = ""
            lblNFPotassiumDVal.Text = ""
            lblNFTotalCarbohydrateVal.Text = ""
            lblNFTotalCarbohydrateDVal.Text = ""
            lblNFDietaryFiberVal.Text = ""
            lblNFDietaryFiberDVal.Text = ""
            lblNFSugarsVal.Text = ""
            lblNFSugarsDVal.Text = ""
            lblNFProteinVal.Text = ""
            lblNFProteinDVal.Text = ""
            lblNFVitaminADVal.Text = ""
            lblNFVitaminCDVal.Text = ""
            lblNFCalciumDVal.Text = ""
            lblNFIronDVal.Text = ""
            lblNFVitaminEDVal.Text = ""
            lblNFThiaminDval.Text = ""
            lblNFRiboflavinDVal.Text = ""
            lblNFNiacinDVal.Text = ""
            lblNFVitaminB6DVal.Text = ""
            lblNFFolateDVal.Text = ""
            lblNFVitaminB12DVal.Text = ""
            lblNFPantothenicAcidDVal.Text = ""
            lblNFPhosphorusDVal.Text = ""
            lblNFMagnesiumDVal.Text = ""
            lblNFZincDVal.Text = ""
            lblNFCopperDVal.Text = ""
        Else
            lblNFCaloriesVal.Text = FormatCalories(0)
            lblNFCaloriesFromFatVal.Text = FormatCalories(30)
            lblNFTotalFatVal.Text = FormatNutrient(2)
            lblNFTotalFatDVal.Text = FormatDailyValue(2)
            lblNFSaturatedFatVal.Text = FormatNutrient(25)
            lblNFSaturatedFatDVal.Text = FormatDailyValue(25)
            lblNFCholesterolVal.Text = FormatNutrient(28)
            lblNFCholesterolDVal.Text = FormatDailyValue(28)
            lblNFSodiumVal.Text = FormatNutrient(8)
            lblNFSodiumDVal.Text = FormatDailyValue(8)
            lblNFPotassiumVal.Text = FormatNutrient(9)
            lblNFPotassiumDVal.Text = FormatDailyValue(9)
            lblNFTotalCarbohydrateVal.Text = FormatNutrient(3)
            lblNFTotalCarbohydrateDVal.Text = FormatDailyValue(3)
            lblNFDietaryFiberVal.Text = FormatNutrient(4)
            lblNFDietaryFiberDVal.Text = FormatDailyValue(4)
            lblNFSugarsVal.Text = FormatNutrient(29)
            lblNFSugarsDVal.Text = FormatDailyValue(29)
            lblNFProteinVal.Text = FormatNutrient(1)
            lblNFProteinDVal.Text = FormatDailyValue(1)
            lblNFVitaminADVal.Text = FormatDailyValue(15)
            lblNFVitaminCDVal.Text = FormatDailyValue(24)
            lblNFCalciumDVal.Text = FormatDailyValue(5)
            lblNFIronDVal.Text = FormatDailyValue(7)
            lblNFVitaminEDVal.Text = FormatDailyValue(16)
            lblNFThiaminDval.Text = FormatDailyValue(17)
            lblNFRiboflavinDVal.Text = FormatDailyValue(18)
            lblNFNiacinDVal.Text = FormatDailyValue(19)
            lblNFVitaminB6DVal.Text = FormatDailyValue(21)
            lblNFFolateDVal.Text = FormatDailyValue(22)
            lblNFVitaminB12DVal.Text = FormatDailyValue(23)
            lblNFPantothenicAcidDVal.Text = FormatDailyValue(20)
            lblNFPhosphorusDVal.Text = FormatDailyValue(6)
            lblNFMagnesiumDVal.Text = FormatDailyValue(10)
            lblNFZincDVal.Text = FormatDailyValue(11)
            lblNFCopperDVal.Text = FormatDailyValue(12)
        End If
    End Sub

    ''' <summary>
    ''' Takes the grid column name from the Field value of dvNutrient entry aNumber. A blank cell
    ''' gives an empty string, and any other value is rounded to two decimals and shown without a
    ''' unit.
    ''' </summary>
    Public Function FormatCalories(ByVal aNumber As Integer) As String
        With gridRecipe.ActiveRow.Cells
            If .Item(dvNutrient.Item(aNumber).Item("Field")).Text = "" Then
                FormatCalories = ""
            Else
                FormatCalories = Math.Round(gridRecipe.ActiveRow.Cells.Item(dvNutrient.Item(aNumber).Item("Field")).Value, 2)
            End If
        End With
    End Function

    ''' <summary>
    ''' Works like FormatCalories but adds the dvNutrient Unit text to the rounded amount, so 12.345
    ''' with unit g becomes 12.35g.
    ''' </summary>
    Public Function FormatNutrient(ByVal aNumber As Integer) As String
        With gridRecipe.ActiveRow.Cells
            If .Item(dvNutrient.Item(aNumber).Item("Field")).Text = "" Then
                FormatNutrient = ""
            Else
                FormatNutrient = CStr(Math.Round(gridRecipe.ActiveRow.Cells.Item(dvNutrient.Item(aNumber).Item("Field")).Value, 2)) + dvNutrient.Item(aNumber).Item("Unit")
            End If
        End With
    End Function

    ''' <summary>
    ''' The percent is the cell value times 100 divided by DailyValue, rounded to a whole number, so
    ''' 13 against a DailyValue of 65 gives 20%. A DailyValue of 0 leaves the percent empty and so
    ''' avoids dividing by zero.
    ''' </summary>
    Public Function FormatDailyValue(ByVal aNumber As Integer) As String
        Dim rc As String
        With gridRecipe.ActiveRow.Cells
            If .Item(dvNutrient.Item(aNumber).Item("Field")).Text = "" Then
                rc = ""
            Else
                If dvNutrient.Item(aNumber).Item("DailyValue") = 0 Then
                    rc = ""
                Else
                    rc = CStr(Math.Round(gridRecipe.ActiveRow.Cells.Item(dvNutrient.Item(aNumber).Item("Field")).Value * 100 / dvNutrient.Item(aNumber).Item("DailyValue"), 0)) + "%"
                End If
                ' When the AvailableField cell reads as False, "**" is appended. That happens even
                ' after an empty percent, so the label can show "**" alone.
                If gridRecipe.ActiveRow.Cells.Item(dvNutrient.Item(aNumber).Item("AvailableField")).Text = False Then
                    rc = rc + "**"
                End If
            End If
            FormatDailyValue = rc
        End With
    End Function

    ''' <summary>
    ''' Sorts dvNutrient by Nutr_Num only while the modal details dialog is open. It then restores
    ''' Nutr_Code, the order the Format functions' position numbers depend on.
    ''' </summary>
    Private Sub btnNFDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNFDetails.Click
        If gridRecipe.Rows.VisibleRowCount = 0 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Dim NFDetails As New FormNutrDetails
        dvNutrient.Sort = "Nutr_Num"
        NFDetails.ShowDialog(Me)
        dvNutrient.Sort = "Nutr_Code"
        NFDetails.Dispose()
    End Sub

    ''' <summary>
    ''' The preparation box is cleared when no rows are visible and otherwise shows the Preparat
    ''' cell text of the active row.
    ''' </summary>
    Private Sub DisplayPreparation()
        If gridRecipe.Rows.VisibleRowCount = 0 Then
            UTEPreparation.Text = ""
        Else
            UTEPreparation.Text = gridRecipe.ActiveRow.Cells("Preparat").Text
        End If
    End Sub

    ''' <summary>
    ''' Cancelling every BeforeToolbarListDropdown means the toolbar list dropdown never opens.
    ''' </summary>
    Private Sub utmMainMenu_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles utmMainMenu.BeforeToolbarListDropdown
        e.Cancel = True
    End Sub

End Class
