Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

''' <summary>
''' Builds both grids once, on Load, from the active row of the main form's gridRecipe and from its
''' dvNutrient, dvIngredientFood and dvDaily_Values views. Nothing refreshes later, so the form
''' shows the recipe that was active when it opened.
''' </summary>
Public Class FormNutrDetails

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Untyped scratch fields that both fill methods reuse as loop counters and lookup results. A
    ''' value left in Temp1 by one method has no meaning in the other.
    ''' </summary>
    Public Temp1, Temp2, Temp3, Temp4, Temp5
    ''' <summary>
    ''' Created once per form instance and given its columns in FormNutrDetailDV. Adding the same
    ''' column names a second time throws, so the fill may run only once per instance.
    ''' </summary>
    Public dtDetailsDV As New DataTable("DetailsDV")
    ''' <summary>
    ''' Like dtDetailsDV, this table gets its columns only once per instance, in
    ''' FormNutrDetailIngredients. It is bound through dvDetailsIngredient.
    ''' </summary>
    Public dtDetailsIngredient As New DataTable("DetailsIngredient")
    Public textNote1, textNote2 As String


    ''' <summary>
    ''' Assumes gridRecipe on the main form has an active row. Every recipe value on this form is
    ''' read from that row, and the reads fail without it.
    ''' </summary>
    Private Sub FormNutrDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form is resized before the grids are filled. FormNutrDetailDV later sizes its fixed
        ' columns from auto-resized widths, not from the form size.
        Call FormSize()

        Call FormNutrDetailDV()
        Call FormNutrDetailIngredients()
        Me.Text = "Nutrition Details: " & MainForms.FormMain.gridRecipe.ActiveRow.Cells("Recipe").Text
        ' Moving focus into the Daily Values panel raises PanelDetailsDV_Enter, which replaces the
        ' designer placeholder text in both note labels.
        Me.PanelDetailsDV.Select()
    End Sub

    Private Sub FormSize()
        ' Scales the designer size by the main form's factors. For example, width 695 × 1.25 =
        ' 868.75 is stored as the integer 869; the form is then re-centred for the new size.
        Me.Width = Me.Width * MainForms.FormMain.FormScaleWidth
        Me.Height = Me.Height * MainForms.FormMain.FormScaleHeight

        Me.CenterToScreen()
    End Sub

    Private Sub btnDetailsOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetailsOK.Click
        Me.Close()
    End Sub

    Private Sub FormNutrDetails_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Unbinds both grids while the form closes, so they stop showing the two views during
        ' teardown.
        gridDetailsDV.DataSource = Nothing
        gridDetailsIngredients.DataSource = Nothing
    End Sub


    ''' <summary>
    ''' Builds one row per recipe ingredient holding its nutrient amounts per serving, followed by a
    ''' TOTAL row. Each nutrient gets a Single value column and a hidden Boolean column that records
    ''' whether data existed for it.
    ''' </summary>
    Private Sub FormNutrDetailIngredients()
        Dim dtCol As DataColumn
        Dim foundRows() As System.Data.DataRowView
        Dim selectString As String
        Dim Recipe_Code, servings As Integer
        Dim foundIngred, rowX, rowX_less1, ingredX As Object
        Dim rowFoodDescr, rowIngredNum As System.Data.DataRow
        Dim result As Object

        With MainForms.FormMain
            ' Recipe_Code selects the ingredient rows below. Servings divides every amount.
            Recipe_Code = .gridRecipe.ActiveRow.Cells("Recipe_Cod").Value
            servings = .gridRecipe.ActiveRow.Cells("Servings").Value
            selectString = .gridRecipe.ActiveRow.Cells("Recipe").Text

            ' Set the columns for the datatable by looping through the nutrients in dvNutrient
            dtCol = New DataColumn("Ingred_Num", GetType(Integer))
            dtDetailsIngredient.Columns.Add(dtCol)
            dtCol = New DataColumn("Food_Descr", GetType(String))
            dtCol.MaxLength = 177
            dtDetailsIngredient.Columns.Add(dtCol)
            For Temp1 = 0 To .dvNutrient.Count - 1
                ' Find looks up the row whose sort key is Temp1 + 1, so columns are added in key
                ' order 1, 2, 3… whatever the view's row order. Keys must run from 1 to Count
                ' without gaps, or Find returns -1 and Item fails.
                Temp2 = .dvNutrient.Find(Temp1 + 1)
                dtCol = New DataColumn(.dvNutrient.Item(Temp2)("Field"), GetType(Single))
                dtDetailsIngredient.Columns.Add(dtCol)
                dtCol = New DataColumn(.dvNutrient.Item(Temp2)("AvailableField"), GetType(Boolean))
                dtDetailsIngredient.Columns.Add(dtCol)
            Next

            dvDetailsIngredient.Table = dtDetailsIngredient
            ' A sort on Ingred_Num is required because dvDetailsIngredient.Find, used below,
            ' searches on the sort key.
            dvDetailsIngredient.Sort = "Ingred_Num"
            gridDetailsIngredients.DataSource = dvDetailsIngredient
            gridDetailsIngredients.Text = MainForms.FormMain.gridRecipe.ActiveRow.Cells("Recipe").Text & ": Ingredient Nutrient Content* (Per Serving)"

            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Ingred_Num").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Food_Descr").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Food_Descr").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Ingred_Num").Header.Caption = "#"
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Food_Descr").Header.Caption = "Ingredient"
            For Temp1 = 0 To .dvNutrient.Count - 1
                Temp2 = .dvNutrient.Find(Temp1 + 1)
                gridDetailsIngredients.DisplayLayout.Bands(0).Columns(.dvNutrient.Item(Temp2)("Field")).Header.Caption = .dvNutrient.Item(Temp2)("Abbrev") + " (" + .dvNutrient.Item(Temp2)("Unit") + ")"
                gridDetailsIngredients.DisplayLayout.Bands(0).Columns(.dvNutrient.Item(Temp2)("Field")).Format = "N2"
                gridDetailsIngredients.DisplayLayout.Bands(0).Columns(.dvNutrient.Item(Temp2)("AvailableField")).Hidden = True
            Next
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Ingred_Num").Width = 30
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns("Food_Descr").Width = 250
            ' 30 + 250 = 280 pixels, the combined width of the # and Ingredient columns. The split
            ' leaves those two in a fixed left region while the nutrient columns scroll.
            gridDetailsIngredients.DisplayLayout.ColScrollRegions(0).Split(280)
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns(0).Header.ExclusiveColScrollRegion = gridDetailsIngredients.DisplayLayout.ColScrollRegions(0)
            gridDetailsIngredients.DisplayLayout.Bands(0).Columns(1).Header.ExclusiveColScrollRegion = gridDetailsIngredients.DisplayLayout.ColScrollRegions(0)

            dtDetailsIngredient.Rows.Clear()
            ' FindRows needs dvIngredientFood to be sorted by recipe code. With no match it
            ' returns an empty array, whose upper bound is -1, so no rows and no TOTAL row are
            ' added.
            foundRows = .dvIngredientFood.FindRows(Recipe_Code)

            If foundRows.GetUpperBound(0) <> -1 Then
                ' foundRows is sorted by Ingred_Num first, so ingredients are added in number
                ' order whatever order FindRows returned, even when the numbers have gaps.
                System.Array.Sort(foundRows, New IngredNumComparer)
                For ingredX = 0 To foundRows.GetUpperBound(0)
                    rowX = ingredX
                    rowFoodDescr = dtDetailsIngredient.NewRow
                    rowFoodDescr("Ingred_Num") = foundRows(rowX)("Ingred_Num")
                    rowFoodDescr("Food_Descr") = foundRows(rowX)("Food_Descr")
                    dtDetailsIngredient.Rows.Add(rowFoodDescr)

                    ' Index of the row just added, within the sorted view. The nutrient values and
                    ' flags below are written through this index.
                    foundIngred = dvDetailsIngredient.Find(foundRows(rowX)("Ingred_Num"))

                    ' Ingredients with a null or zero Food_Code get no amounts. The loop further
                    ' down then marks all of their flags False.
                    If Not IsDBNull(foundRows(rowX)("Food_Code")) Then
                        If foundRows(rowX)("Food_Code") <> 0 Then

                            ' Walks dvNutrient by position rather than by Find, which is enough
                            ' here because every nutrient is visited once.
                            For rowX_less1 = 0 To .dvNutrient.Count - 1
                                If IsDBNull(foundRows(rowX)(.dvNutrient.Item(rowX_less1)("Field"))) Then
                                    dvDetailsIngredient.Item(foundIngred)(.dvNutrient.Item(rowX_less1)("AvailableField")) = False
                                Else
                                    ' Amount = Quantity × Gm_Weight × nutrient value / 100. For
                                    ' example, 2 × 50 × 10 / 100 = 10, which becomes 2.5 per
                                    ' serving when Servings is 4.
                                    result = foundRows(rowX)("Quantity") * foundRows(rowX)("Gm_Weight") * foundRows(rowX)(.dvNutrient.Item(rowX_less1)("Field")) / 100

                                    ' When Servings is 0, the whole-recipe amount is kept rather
                                    ' than dividing by zero.
                                    If servings <> 0 Then result = result / servings

                                    dvDetailsIngredient(foundIngred)(.dvNutrient.Item(rowX_less1)("Field")) = result

                                    ' Check if nutrient is available for this ingredient
                                    If IsDBNull(dvDetailsIngredient(foundIngred)(.dvNutrient.Item(rowX_less1)("AvailableField"))) Then
                                        dvDetailsIngredient(foundIngred)(.dvNutrient.Item(rowX_less1)("AvailableField")) = True
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Any flag still null becomes False, so every ingredient row ends up with a
                    ' True or False flag for each nutrient.
                    For rowX_less1 = 0 To .dvNutrient.Count - 1
                        If IsDBNull(dvDetailsIngredient(foundIngred)(.dvNutrient.Item(rowX_less1)("AvailableField"))) Then
                            dvDetailsIngredient(foundIngred)(.dvNutrient.Item(rowX_less1)("AvailableField")) = False
                        End If
                    Next
                Next
                ' The sort is cleared before the TOTAL row is added. Its null Ingred_Num would
                ' sort first, while insertion order (already ingredients by number) keeps TOTAL
                ' last.
                dvDetailsIngredient.Sort = Nothing

                ' Add the footer row
                rowIngredNum = dtDetailsIngredient.NewRow
                rowIngredNum("Food_Descr") = "TOTAL"
                For rowX_less1 = 0 To .dvNutrient.Count - 1
                    ' The totals are copied from the recipe row's cells of the same field names,
                    ' not summed from the rows above. gridRecipe must therefore have a column for
                    ' every nutrient field.
                    rowIngredNum(.dvNutrient.Item(rowX_less1)("Field")) = .gridRecipe.ActiveRow.Cells(.dvNutrient.Item(rowX_less1)("Field")).Value
                Next
                dtDetailsIngredient.Rows.Add(rowIngredNum)

            End If

            If gridDetailsIngredients.Rows.VisibleRowCount Then
                ' The last row is TOTAL when ingredients were found. It is made active and bold,
                ' and then the first row is scrolled into view so the list starts at the top.
                gridDetailsIngredients.ActiveRow = gridDetailsIngredients.GetRow(ChildRow.Last)
                gridDetailsIngredients.ActiveRow.Selected = True
                gridDetailsIngredients.ActiveRow.Appearance.FontData.Bold = DefaultableBoolean.[True]
                gridDetailsIngredients.ActiveRowScrollRegion.ScrollRowIntoView(gridDetailsIngredients.GetRow(ChildRow.First))
            End If

        End With

    End Sub

    Friend Class IngredNumComparer
        Implements System.Collections.IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Return CInt(CType(x, System.Data.DataRowView)("Ingred_Num")).CompareTo(CInt(CType(y, System.Data.DataRowView)("Ingred_Num")))
        End Function
    End Class

    Private Sub PanelDetailsIngredients_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelDetailsIngredients.Enter
        ' Note 2 is cleared because the ** marker appears only in the Daily Values grid.
        lblDetailsNote1.Text = "*Based on the USDA Nutrient Database for Standard Reference, Release 15, August 2002."
        lblDetailsNote2.Text = ""
    End Sub

    ''' <summary>
    ''' Builds one row per age group from dvDaily_Values. Each nutrient cell holds the recipe's
    ''' per-serving amount as text, such as "25%", "25%**" or "", which is why these columns are
    ''' String rather than numeric.
    ''' </summary>
    Private Sub FormNutrDetailDV()

        Dim dtCol As DataColumn
        Dim rowDetailsDV As System.Data.DataRow
        Dim form_form As System.Data.DataRow

        With MainForms.FormMain
            ' Set the table columns for the DataView
            dtCol = New DataColumn("DV_Code", GetType(Integer))
            dtDetailsDV.Columns.Add(dtCol)
            dtCol = New DataColumn("Age", GetType(String))
            dtCol.MaxLength = 20
            dtDetailsDV.Columns.Add(dtCol)
            dtCol = New DataColumn("CaloriesPerDay", GetType(Integer))
            dtDetailsDV.Columns.Add(dtCol)
            For Temp1 = 0 To .dvNutrient.Count - 1
                ' Only nutrients that have a daily value column get a column here. Columns follow
                ' dvNutrient's current row order, unlike the key order used for the ingredient
                ' grid.
                If .dvDaily_Values.Table.Columns.Contains(.dvNutrient.Item(Temp1)("Field")) Then
                    dtCol = New DataColumn(.dvNutrient.Item(Temp1)("Field"), GetType(String))
                    dtCol.MaxLength = 10
                    dtDetailsDV.Columns.Add(dtCol)
                End If
            Next

            dvDetailsDV.Table = dtDetailsDV
            dvDetailsDV.Sort = "DV_Code"
            gridDetailsDV.DataSource = dvDetailsDV
            gridDetailsDV.Text = MainForms.FormMain.gridRecipe.ActiveRow.Cells("Recipe").Text & ": Contribution to Recommended Daily Values* (Per Serving)"

            gridDetailsDV.DisplayLayout.Bands(0).Columns("DV_Code").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
            gridDetailsDV.DisplayLayout.Bands(0).Columns("DV_Code").Hidden = True

            gridDetailsDV.DisplayLayout.Bands(0).Columns("Age").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
            gridDetailsDV.DisplayLayout.Bands(0).Columns("Age").CellAppearance.TextHAlign = Infragistics.Win.HAlign.Left
            gridDetailsDV.DisplayLayout.Bands(0).Columns("Age").Header.Caption = "Age  Group"
            gridDetailsDV.DisplayLayout.Bands(0).Columns("CaloriesPerDay").Header.Caption = "Calories/day"
            For Temp1 = 0 To .dvNutrient.Count - 1
                If .dvDaily_Values.Table.Columns.Contains(.dvNutrient.Item(Temp1)("Field")) Then
                    gridDetailsDV.DisplayLayout.Bands(0).Columns(.dvNutrient.Item(Temp1)("Field")).Header.Caption = .dvNutrient.Item(Temp1)("Abbrev")
                End If
            Next

            dtDetailsDV.Rows.Clear()
            ' Rows follow dvDaily_Values order. The view's DV_Code sort controls how they are
            ' displayed.
            For Temp1 = 0 To .dvDaily_Values.Count - 1
                rowDetailsDV = dtDetailsDV.NewRow
                rowDetailsDV("DV_Code") = .dvDaily_Values(Temp1)("DV_Code")
                rowDetailsDV("Age") = .dvDaily_Values(Temp1)("Age")
                rowDetailsDV("CaloriesPerDay") = .dvDaily_Values(Temp1)("Energ_Kcal")

                For Temp2 = 0 To .dvNutrient.Count - 1
                    If .dvDaily_Values.Table.Columns.Contains(.dvNutrient.Item(Temp2)("Field")) Then
                        Temp3 = .dvDaily_Values(Temp1).Item(.dvNutrient.Item(Temp2)("Field"))
                        ' The cell is left blank when the recipe has no amount for the nutrient,
                        ' or when the daily value is null or 0. The zero case also avoids dividing
                        ' by zero.
                        If .gridRecipe.ActiveRow.Cells(.dvNutrient.Item(Temp2)("Field")).Text = "" Then
                            rowDetailsDV(.dvNutrient.Item(Temp2)("Field")) = ""

                        ElseIf IsDBNull(Temp3) Then
                            rowDetailsDV(.dvNutrient.Item(Temp2)("Field")) = ""

                        ElseIf Temp3 = 0 Then
                            rowDetailsDV(.dvNutrient.Item(Temp2)("Field")) = ""

                        Else
                            ' Percentage = round(recipe amount × 100 / daily value). For example,
                            ' 12.5 against 50 gives "25%". Math.Round rounds halves to even, so
                            ' 12.5% shows as "12%".
                            rowDetailsDV(.dvNutrient.Item(Temp2)("Field")) = System.Math.Round(.gridRecipe.ActiveRow.Cells(.dvNutrient.Item(Temp2)("Field")).Value * 100 / Temp3, 0) & "%"

                            ' Add "**" to all nutrients which have null values.  Nutritional information is not 
                            ' available for all ingredients.  Only available nutritional information by ingredient 
                            ' is used in making the calculated totals for each recipe in table Recipe_Nutrient.

                            If .gridRecipe.ActiveRow.Cells(.dvNutrient.Item(Temp2)("AvailableField")).Text = False Then
                                ' form_form refers to the same row, so "**" is appended to the
                                ' text just written. For example, "25%" becomes "25%**" when the
                                ' recipe's availability flag for the nutrient reads False.
                                form_form = rowDetailsDV
                                form_form(.dvNutrient.Item(Temp2)("Field")) += "**"
                            End If
                        End If
                    End If
                Next
                dtDetailsDV.Rows.Add(rowDetailsDV)
            Next

            ' Format rows that are missing the calories per day item.
            For Temp1 = 0 To gridDetailsDV.Rows.Count - 1
                ' Age groups with no calorie figure are shown in bold.
                If IsDBNull(gridDetailsDV.Rows(Temp1).Cells("CaloriesPerDay").Value) Then
                    gridDetailsDV.Rows(Temp1).Appearance.FontData.Bold = DefaultableBoolean.[True]
                End If
            Next


            For Temp1 = 0 To gridDetailsDV.DisplayLayout.Bands(0).Columns.Count - 1
                gridDetailsDV.DisplayLayout.Bands(0).Columns(Temp1).PerformAutoResize()
            Next

            ' The widths are taken after auto-resizing, so the split follows the content. For
            ' example, 90 + 70 = 160 fixes Age and Calories/day, along with the hidden DV_Code, in
            ' the left region.
            Temp1 = gridDetailsDV.DisplayLayout.Bands(0).Columns("Age").Width + gridDetailsDV.DisplayLayout.Bands(0).Columns("CaloriesPerDay").Width

            gridDetailsDV.DisplayLayout.ColScrollRegions(0).Split(Temp1)
            ' Columns 0 to 2 are DV_Code, Age and CaloriesPerDay because of the order in which
            ' they were added above.
            gridDetailsDV.DisplayLayout.Bands(0).Columns(0).Header.ExclusiveColScrollRegion = gridDetailsDV.DisplayLayout.ColScrollRegions(0)
            gridDetailsDV.DisplayLayout.Bands(0).Columns(1).Header.ExclusiveColScrollRegion = gridDetailsDV.DisplayLayout.ColScrollRegions(0)
            gridDetailsDV.DisplayLayout.Bands(0).Columns(2).Header.ExclusiveColScrollRegion = gridDetailsDV.DisplayLayout.ColScrollRegions(0)

            ' Assumes dvDaily_Values produced at least one row. Otherwise GetRow yields no row and
            ' setting Selected fails.
            gridDetailsDV.ActiveRow = gridDetailsDV.GetRow(ChildRow.First)
            gridDetailsDV.ActiveRow.Selected = True

        End With

    End Sub

    Private Sub PanelDetailsDV_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelDetailsDV.Enter
        ' Note 2 explains the "**" that FormNutrDetailDV appends to nutrients whose data is
        ' incomplete.
        lblDetailsNote1.Text = "*Based on 2001 RDIs (FDA), 2001 DRIs & 1989 RDAs (Food & Nutrition Board). Your daily values may vary depending on your height, weight, activity level, health and other factors."
        lblDetailsNote2.Text = "**Nutrient information is not available for all ingredients. Amount is based on available nutrient data."
    End Sub
End Class
