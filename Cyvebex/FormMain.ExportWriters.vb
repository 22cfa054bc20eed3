Option Strict Off
Option Explicit On 
Imports System.IO
Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region "Export to MM"
    ''' <summary>
    ''' Appends one Meal-Master block for mRecipe_Cod to sw, which the caller opens and closes; if
    ''' the recipe is not in dvRecipe, nothing is written.
    ''' </summary>
    Private Sub WriteMM(ByVal mRecipe_Cod As Integer, _
     ByVal sw As StreamWriter)

        Dim myS As String
        Dim parse As String()
        Dim myFrac, myUnit As String
        Dim sUnit() As String
        Dim myDescr As String
        Dim sDescr() As String
        Dim sPrep() As String
        Dim RecS1 As DataView
        Dim RecS2 As DataRowView()

        ' Find searches on dvRecipe's current sort key and returns -1 when no row matches, which
        ' skips the whole block.
        Temp1 = dvRecipe.Find(mRecipe_Cod)  ' this is the record pointer
        If Temp1 <> -1 Then
            sw.WriteLine("---------- Exported from Recipe CyveBex to Meal-Master (tm) format")
            sw.WriteLine(" ")

            ' Mid keeps at most the first 60 characters of the recipe name.
            sw.WriteLine("      Title: " & Mid(dvRecipe(Temp1)("Recipe"), 1, 60))

            Temp2 = " Categories: "
            ' FindRows only works on the view's sort key, so the sort is switched to Recipe_Cod
            ' for the lookup and then restored to the order the rest of the form uses.
            dvRecipe_Type_Res.Sort = "Recipe_Cod"
            RecS1 = dvRecipe_Type_Res
            RecS2 = RecS1.FindRows(New Object() {mRecipe_Cod})
            dvRecipe_Type_Res.Sort = "Recipe_Grp, Recipe_Typ, Recipe_Cod"
            If RecS2.GetUpperBound(0) <> -1 Then
                For Temp3 = 0 To RecS2.GetUpperBound(0)
                    ' A recipe filed directly under a group has type "(None)", so the group name
                    ' is shown instead.
                    If RecS2(Temp3)("Recipe_Typ") = "(None)" Then
                        Temp4 = RecS2(Temp3)("Recipe_Grp")
                    Else
                        Temp4 = RecS2(Temp3)("Recipe_Typ")
                    End If
                    ' Only the first letter is kept upper case, so "MAIN DISH" is written as "Main
                    ' dish".
                    Temp2 += UCase(Mid(CStr(Temp4), 1, 1)) & LCase(Mid(CStr(Temp4), 2))
                    ' With seven matching rows, indexes 0 to 4 are written with commas after 0 to
                    ' 3, and the loop stops at 4, so at most five categories appear with no
                    ' trailing comma.
                    If Temp3 < 4 And Temp3 < RecS2.GetUpperBound(0) Then Temp2 += ", "
                    If Temp3 = 4 Then Exit For 'max. 5 to display
                Next
            End If
            sw.WriteLine(Temp2)
            Temp2 = "      Yield: " & dvRecipe(Temp1)("Servings") & " Servings"
            sw.WriteLine(Temp2)
            sw.WriteLine(" ")

            '=========================ingredients
            dvIngredient.Sort = "Recipe_Cod"
            RecS1 = dvIngredient
            RecS2 = RecS1.FindRows(New Object() {mRecipe_Cod})
            ' This restores the sort after the ingredient lookup, as for the categories above.
            dvIngredient.Sort = "Recipe_Cod, Ingred_Cod"
            If RecS2.GetUpperBound(0) <> -1 Then
                For Temp3 = 0 To RecS2.GetUpperBound(0)
                    myFrac = RecS2(Temp3)("Fraction")
                    ' The amount fills exactly columns 1 to 7 and is followed by a space: "1/2"
                    ' becomes "    1/2 ", and longer text is cut to 7 characters.
                    Temp2 = Mid(myFrac.PadLeft(7), 1, 7) & " "
                    myUnit = RecS2(Temp3)("Unit")
                    If Trim(myUnit) = "" Then
                        Temp2 += "   "
                    Else
                        sUnit = myUnit.Split(" ")
                        ' The first pass compares only the unit's first word, case-insensitively,
                        ' against both the Meal-Master description and the program's own unit
                        ' name.
                        For Temp4 = 0 To dsParameter.Param_MMUnit.Count - 1
                            If (dsParameter.Param_MMUnit(Temp4).MMDescr <> "" And InStr(sUnit(0), dsParameter.Param_MMUnit(Temp4).MMDescr, CompareMethod.Text) <> 0) Or _
                                (dsParameter.Param_MMUnit(Temp4).NBUnit <> "" And InStr(sUnit(0), dsParameter.Param_MMUnit(Temp4).NBUnit, CompareMethod.Text) <> 0) Then
                                myUnit = dsParameter.Param_MMUnit(Temp4).MMUnit
                                Temp2 += myUnit.PadRight(3)
                                Exit For
                            End If
                        Next
                        ' A For loop that ends without Exit For leaves Temp4 equal to Count, so
                        ' this test means that no match was found; the first two words are then
                        ' tried together.
                        If Temp4 = dsParameter.Param_MMUnit.Count And sUnit.GetUpperBound(0) > 0 Then
                            For Temp4 = 0 To dsParameter.Param_MMUnit.Count - 1
                                If (dsParameter.Param_MMUnit(Temp4).MMDescr <> "" And InStr(sUnit(0) & " " & sUnit(1), dsParameter.Param_MMUnit(Temp4).MMDescr, CompareMethod.Text) <> 0) Or _
                                    (dsParameter.Param_MMUnit(Temp4).NBUnit <> "" And InStr(sUnit(0) & " " & sUnit(1), dsParameter.Param_MMUnit(Temp4).NBUnit, CompareMethod.Text) <> 0) Then
                                    myUnit = dsParameter.Param_MMUnit(Temp4).MMUnit
                                    Temp2 += myUnit.PadRight(3)
                                    Exit For
                                End If
                            Next
                        End If
                        ' If no unit matches, the text is still the original unit, so "pinch"
                        ' becomes three blanks followed by "(pinch) ". An empty Param_MMUnit table
                        ' always reaches this case.
                        If Temp4 = dsParameter.Param_MMUnit.Count Then
                            Temp2 += "   (" & myUnit & ") "
                        End If
                    End If
                    myDescr = RecS2(Temp3)("Food_Descr")
                    sDescr = myDescr.Split(" ")
                    For Temp4 = 0 To sDescr.GetUpperBound(0)
                        ' Words are added while the line, without its trailing space, stays within
                        ' 39 characters; a word that would make it 40 starts a new line.
                        Temp5 = Len(Temp2 + sDescr(Temp4))
                        If Temp5 <= 39 Then
                            Temp2 += sDescr(Temp4) & " "
                        Else
                            sw.WriteLine(RTrim(Temp2))
                            ' Continuation lines are indented 11 spaces and marked with a leading
                            ' hyphen.
                            Temp2 = "           -" & sDescr(Temp4) + " "
                        End If
                    Next
                    sw.WriteLine(RTrim(Temp2))
                Next
            End If
            sw.WriteLine(" ")

            '=========================preparation
            myS = dvRecipe(Temp1)("Preparat")
            ' With Option Strict Off the string is converted to a single Char, so the text is
            ' split on the carriage return only; the next line strips the line feed left at the
            ' start of each piece.
            parse = myS.Split(vbCrLf)
            For Temp3 = 0 To parse.GetUpperBound(0)
                parse(Temp3) = parse(Temp3).Trim(vbLf)
                sPrep = parse(Temp3).Split(" ")
                Temp2 = "  "
                For Temp4 = 0 To sPrep.GetUpperBound(0)
                    Temp5 = Len(Temp2 + sPrep(Temp4))
                    ' Preparation paragraphs are wrapped at 77 characters with a two-space indent,
                    ' and an empty paragraph produces a blank line.
                    If Temp5 <= 77 Then
                        Temp2 += sPrep(Temp4) + " "
                    Else
                        sw.WriteLine(RTrim(Temp2))
                        Temp2 = "  " & sPrep(Temp4) + " "
                    End If
                Next
                sw.WriteLine(RTrim(Temp2))
            Next
            sw.WriteLine(" ")
            ' The "-----" line closes the Meal-Master recipe block.
            sw.WriteLine("-----")
            sw.WriteLine(" ")
            sw.WriteLine(" ")
        End If
    End Sub
    ''' <summary>
    ''' RecipeSet must be one of the three literal menu texts; the selected rows are gathered into
    ''' dsNB1XML and written as a single XML file without a schema.
    ''' </summary>
    Private Sub ExportNB(ByVal RecipeSet As String, ByVal FileName As String)

        Dim myRow As Integer

        Cursor.Current = Cursors.WaitCursor
        Try
            dsNB1XML.Clear()
            ' myRow stays 1 for the single-recipe case so that the final message reports one
            ' recipe.
            myRow = 1
            Select Case RecipeSet
                Case "Selected Recipe"
                    WriteNB(gridRecipe.ActiveRow.Cells("Recipe_Cod").Value)

                Case "Selected Group", "Selected Type"
                    ' Only rows visible in the grid are exported. After the loop, myRow equals
                    ' VisibleRowCount, which the message uses as the count.
                    For myRow = 0 To gridRecipe.Rows.VisibleRowCount - 1
                        WriteNB(gridRecipe.Rows.GetRowAtVisibleIndex(myRow).Cells("Recipe_Cod").Value)
                        UltraStatusBar1.Panels("TextPanel").Text = (myRow + 1) & " " & gridRecipe.Rows.GetRowAtVisibleIndex(myRow).Cells("Recipe").Text
                        ' DoEvents lets the status bar repaint during a long export, and the wait
                        ' cursor is set again because processing messages can restore the default
                        ' cursor.
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    Next myRow
                Case "All Recipes"
                    For myRow = 0 To gridRecipe.Rows.Count - 1
                        WriteNB(gridRecipe.Rows(myRow).Cells("Recipe_Cod").Value)
                        UltraStatusBar1.Panels("TextPanel").Text = (myRow + 1) & " " & gridRecipe.Rows(myRow).Cells("Recipe").Text
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    Next
            End Select

            dsNB1XML.AcceptChanges()
            dsNB1XML.WriteXml(FileName, XmlWriteMode.IgnoreSchema)
            dsNB1XML.Clear()
            StatusBarInit()

            Cursor.Current = Cursors.Default
            MessageBox.Show(myRow & " CyveBex recipes were exported to " & FileName, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch
            ' The legacy Err object still holds the exception's details inside a bare Catch.
            Temp1 = "Error # " & Err.Number & " was generated by " & Err.Source & ":" & vbCrLf & _
                Err.Description & vbCrLf & ErrorToString(Err.Number)
            MessageBox.Show(CStr(("Exporting CyveBex XML Recipes." & vbCrLf) + Temp1), "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub WriteNB(ByVal mRecipe_Cod As Integer)
        Dim myRow As DataRow()

        ' Recipe_Cod is quoted in the filter, and the DataTable expression engine converts it to
        ' the column's type for the comparison.
        myRow = dsRecipe.Recipe.Select("Recipe_Cod = '" & mRecipe_Cod & "'")
        ' Merge copies the rows into the matching tables of dsNB1XML, so repeated calls build up
        ' every exported recipe with its types and ingredients.
        dsNB1XML.Merge(myRow)

        myRow = dsRecipeTypeTree.Recipe_Type_Res.Select("Recipe_Cod = '" & mRecipe_Cod & "'")
        dsNB1XML.Merge(myRow)

        myRow = dsRecipe.Ingredient.Select("Recipe_Cod = '" & mRecipe_Cod & "'")
        dsNB1XML.Merge(myRow)

    End Sub

#End Region
End Class
