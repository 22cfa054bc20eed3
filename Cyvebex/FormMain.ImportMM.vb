Imports System.IO
Imports Cyvebex.General_Function_Library
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Cyvebex.Help_Text
Imports Infragistics.Win.Printing
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinEditors
Imports Microsoft.Win32


Partial Public Class FormMain
    Inherits System.Windows.Forms.Form


#Region " Meal-Master Import Routines........."

    ''' <summary>
    ''' Works as a line-by-line state machine: Searching, then FoundHeader, FoundTitle,
    ''' FoundCategories and FoundServings, then back to Searching at the end marker. Ingredients and
    ''' directions are buffered for each recipe, and rows are written only when the end marker
    ''' arrives and the recipe has both.
    ''' </summary>
    Private Sub ImportMM(ByVal FileName As String)
        Dim line As String
        Dim category As String
        Dim count As Integer   'Number of ingredients
        Dim direction As String
        Dim ingredient As String
        Dim MultiNutQty As String
        Dim SrvMod As Double
        Dim result As Integer   'Number of recipes
        Dim servings As Integer
        Dim stage As String
        Dim Title As String
        Dim unit As String
        ' Columns hold the numeric quantity (0), the fraction text (1), the unit (2) and the
        ' description (3); ingredients run along the second dimension because ReDim Preserve can
        ' only resize the last one.
        Dim ingr(,) As Object
        Dim Group As String
        Dim Type As String
        Dim drRecipe As DataRow
        Dim drRecipeType As DataRow
        Dim drIngrd As DataRow
        Dim FileLine As StreamReader

        Try
            Cursor.Current = Cursors.WaitCursor
            FileLine = File.OpenText(FileName)
            ' Starts with a single empty slot; count, not the array size, says how many ingredient
            ' slots are valid.
            ReDim ingr(3, 0)
            Group = ""
            Type = ""
            result = 0  'Number of recipes
            ' Lines before the first header, and lines between recipes, are ignored while in this
            ' stage.
            stage = "Searching"
            Do While FileLine.Peek <> -1
                line = FileLine.ReadLine
                Select Case stage
                    Case "Searching"
                        'When the start of a recipe is found set to the header stage
                        If InStr(line, "Meal-Master") And (Mid(line, 1, 5) = "-----" Or Mid(line, 1, 10) = "MMMMM-----") Then stage = "FoundHeader"
                    Case "FoundHeader"
                        'When the Title line is found capture the title
                        Temp1 = InStr(line, "Title: ")
                        ' The tag must start within the first seven columns, begin the trimmed
                        ' line, and be followed by a non-blank title; otherwise the stage stays at
                        ' FoundHeader.
                        If Temp1 <> 0 And Temp1 <= 7 And Mid(Trim(line), 1, Len("Title: ")) = "Title: " And Trim(Mid(line, Temp1 + Len("Title: "))) <> "" Then
                            stage = "FoundTitle"
                            Title = Mid(line, Temp1 + Len("Title: "))
                        End If
                    Case "FoundTitle"
                        'When the Categories line is found capture the categories
                        Temp1 = InStr(line, "Categories: ")
                        If Temp1 <> 0 And Mid(Trim(line), 1, Len("Categories: ")) = "Categories: " Then
                            stage = "FoundCategories"
                            category = Mid(line, Temp1 + Len("Categories: "))
                        End If
                    Case "FoundCategories"
                        'When ever a Yield line is found capture the integer value
                        If InStr(line, "Yield: ") <> 0 Then
                            ' Only the first number counts: "6 to 8 Servings" gives 6.
                            Temp4 = ""
                            For Temp1 = 1 To Len(line)
                                Temp2 = Mid(line, Temp1, 1)
                                Temp3 = InStr("1234567890", Temp2)
                                If Temp3 <> 0 Then Temp4 += Temp2 Else If Temp4 <> "" Then Exit For
                            Next
                            If Val(Temp4) <> 0 And Val(Temp4) <= 999 Then
                                stage = "FoundServings"
                                servings = Temp4
                                ' Resetting count and direction here starts a fresh ingredient
                                ' list and direction text for each recipe.
                                count = 0
                                direction = ""
                            End If
                        End If
                    Case "FoundServings"
                        ' These defaults mean an ingredient line without a readable quantity is
                        ' stored with quantity 0, an empty fraction and an empty unit.
                        SrvMod = 0.0#
                        MultiNutQty = ""
                        unit = ""
                        ingredient = ""
                        'Determine if it is an ingredient or a direction
                        Temp1 = Trim(Mid(line, 1, 7))
                        Temp2 = FractionToNumber(Temp1)
                        Temp3 = DecimalToNumber(Temp1)
                        If Temp1 <> "" AndAlso (Temp2 <> -1 Or Temp3 <> -1) Then
                            'If the Quantity was determined then calculate the CyveBex Fraction and determine the unit
                            If Temp2 <> -1 Then
                                SrvMod = Temp2
                                MultiNutQty = NormalFraction(Temp1)
                            ElseIf Temp3 <> -1 Then
                                SrvMod = Temp3
                                MultiNutQty = BestFraction(Temp3)
                            End If
                            ' The unit code sits in columns 9 and 10; if no Param_MMUnit row
                            ' matches, the raw trimmed code is kept, and an empty table leaves
                            ' unit empty.
                            Temp2 = Mid(line, 9, 2)
                            For Temp3 = 0 To dsParameter.Param_MMUnit.Count - 1
                                If dsParameter.Param_MMUnit.Rows(Temp3).Item("MMUnit") = Trim(Temp2) Then
                                    unit = dsParameter.Param_MMUnit.Rows(Temp3).Item("NBUnit")
                                    Exit For
                                Else
                                    unit = Trim(Temp2)
                                End If
                            Next
                            ' The description starts at column 12; Continue Do skips the later
                            ' checks. A quantity line with no description falls through to those
                            ' checks.
                            If MultiNutQty <> "" And Trim(Mid(line, 12)) <> "" Then
                                ingredient = Mid(line, 12)
                                count += 1
                                ReDim Preserve ingr(3, count - 1)
                                ingr(0, count - 1) = SrvMod
                                ingr(1, count - 1) = MultiNutQty
                                ingr(2, count - 1) = unit
                                ingr(3, count - 1) = ingredient
                                Continue Do
                            End If
                        End If
                        ' Covers lines with a blank quantity field, a unit code in columns 9 and
                        ' 10 and text from column 12.
                        If Trim(Mid(line, 1, 8)) = "" And Trim(Mid(line, 9, 2)) <> "" And Mid(line, 11, 1) = " " And Trim(Mid(line, 12)) <> "" Then
                            'If the Quantity was not determined then the Ingredients Quantity was defined elsewhere.
                            ingredient = Mid(line, 12)
                            Temp2 = Mid(line, 9, 2)
                            For Temp3 = 0 To dsParameter.Param_MMUnit.Count - 1
                                If dsParameter.Param_MMUnit.Rows(Temp3).Item("MMUnit") = Trim(Temp2) Then
                                    unit = dsParameter.Param_MMUnit.Rows(Temp3).Item("NBUnit")
                                    Exit For
                                Else
                                    unit = Trim(Temp2)
                                End If
                            Next
                            count += 1
                            ReDim Preserve ingr(3, count - 1)
                            ingr(0, count - 1) = SrvMod
                            ingr(1, count - 1) = MultiNutQty
                            ingr(2, count - 1) = unit
                            ingr(3, count - 1) = ingredient
                        ElseIf Trim(Mid(line, 1, 11)) = "" And Trim(Mid(line, 13)) <> "" Then
                            'If the Quantity was not determined then see if it should be skiped..
                            If Mid(line, 12, 1) = "-" And count > 0 Then
                                'If the fist char of a line has a - with no quantity or unit do not make it a separate line,
                                'but add to the previous line (This makes the software more compatible with the software it came from.)
                                ingr(3, count - 1) += " " & Trim(Mid(line, 13))
                            Else
                                'If the Quantity was not determined then the Ingredients Quantity was defined elsewhere.
                                ingredient = Mid(line, 12)
                                ' Text starting in column 12 with no quantity or unit becomes its
                                ' own ingredient, unless it starts with a dash.
                                count += 1
                                ReDim Preserve ingr(3, count - 1)
                                ingr(0, count - 1) = SrvMod
                                ingr(1, count - 1) = MultiNutQty
                                ingr(2, count - 1) = unit
                                ingr(3, count - 1) = ingredient
                            End If
                        ElseIf (Mid(line, 1, 5) = "-----" Or Mid(line, 1, 10) = "MMMMM-----") AndAlso _
                               Len(line) >= 40 AndAlso Mid(line, Len(line) / 2, 1) <> "-" Then
                            ' Stripping the leading M's and the dashes on both ends leaves the
                            ' heading text, stored as a quantity-less ingredient so it keeps its
                            ' place in the list.
                            ingredient = line.TrimStart("M"c)
                            ingredient = ingredient.Trim("-"c)
                            count += 1
                            ReDim Preserve ingr(3, count - 1)
                            ingr(0, count - 1) = 0
                            ingr(1, count - 1) = ""
                            ingr(2, count - 1) = ""
                            ingr(3, count - 1) = ingredient
                        ElseIf line = "-----" Or line = "MMMMM" Then
                            'At the end of the recipe add it and search for the next one
                            If count > 0 And direction <> "" Then
                                'Ignore recipes with no ingredients or directions.
                                result += 1
                                ' The counter includes only recipes actually saved; DoEvents lets
                                ' the status bar repaint during long files, and the wait cursor is
                                ' set again afterwards.
                                UltraStatusBar1.Panels("TextPanel").Text = CStr(result) & " " & Title
                                Application.DoEvents()
                                Cursor.Current = Cursors.WaitCursor
                                ' The import category is created only when the first recipe is
                                ' saved, so a file with no valid recipes adds no category;
                                ' ImportTypeAdd's result supplies the group at index 0 and the
                                ' type at index 1.
                                If Group = "" And Type = "" Then
                                    Temp1 = ImportTypeAdd()
                                    Group = Temp1(0)
                                    Type = Temp1(1)
                                End If
                                ' Takes the smallest code not yet in dvRecipe, counting up from 1:
                                ' with codes 1, 2 and 4 in use, the new recipe gets 3.
                                Temp1 = 1
                                Do While dvRecipe.Find(Temp1) <> -1
                                    Temp1 += 1
                                Loop
                                drRecipe = dsRecipe.Recipe.NewRow
                                drRecipe("Recipe_Cod") = Temp1
                                drRecipe("Recipe") = Title
                                drRecipe("Comment") = ""
                                drRecipe("Servings") = servings
                                ' Scaled starts equal to Servings, so the recipe opens at its own
                                ' yield.
                                drRecipe("Scaled") = servings
                                drRecipe("Preparat") = direction
                                drRecipe("Prep_Time") = ""
                                drRecipe("Cook_Time") = ""
                                drRecipe("Source") = ""
                                dsRecipe.Recipe.Rows.Add(drRecipe)
                                ' Ingredient numbers run 1 to count in file order; Food_Code 0
                                ' leaves each line unlinked to a food.
                                For Temp1 = 0 To count - 1
                                    drIngrd = dsRecipe.Ingredient.NewRow
                                    drIngrd("Recipe_Cod") = drRecipe("Recipe_Cod")
                                    drIngrd("Ingred_Cod") = Temp1 + 1
                                    drIngrd("Ingred_Num") = Temp1 + 1
                                    drIngrd("Food_Code") = 0
                                    drIngrd("Sequence") = 0
                                    drIngrd("Quantity") = ingr(0, Temp1)
                                    drIngrd("Food_Descr") = ingr(3, Temp1)
                                    drIngrd("Unit") = ingr(2, Temp1)
                                    drIngrd("Fraction") = ingr(1, Temp1)
                                    dsRecipe.Ingredient.Rows.Add(drIngrd)
                                Next
                                ' This row files the recipe under the import group and type so it
                                ' shows in that tree branch.
                                drRecipeType = dsRecipeTypeTree.Recipe_Type_Res.NewRow
                                drRecipeType("Recipe_Grp") = Group
                                drRecipeType("Recipe_Typ") = Type
                                drRecipeType("Recipe_Cod") = drRecipe("Recipe_Cod")
                                dsRecipeTypeTree.Recipe_Type_Res.Rows.Add(drRecipeType)
                            End If
                            ' The stage returns to Searching even when the recipe was skipped, so
                            ' the next header can still be found.
                            stage = "Searching"
                        ElseIf Trim(line) = "" Then
                            ' A blank line adds a paragraph break only after directions have
                            ' begun, so leading blank lines are dropped.
                            If direction <> "" Then direction &= vbCrLf
                        Else
                            'If the line contained characters add them to the directions
                            direction &= Trim(line) & vbCrLf
                        End If
                End Select
            Loop
            FileLine.Close()
            ' Group and Type are set only once a recipe has been saved, so this branch means at
            ' least one recipe was imported.
            If Group <> "" And Type <> "" Then
                UltraStatusBar1.Panels("TextPanel").Text = "Importing " & CStr(result) & " recipes. Please wait..."
                Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor
                ' The collection is saved before the tree reloads, and the tree node is then
                ' looked up by the group and type joined together.
                DatabaseUpdate()
                TreeRecipeTypeLoad()
                Temp1 = TreeRecipeType.GetNodeByKey(Group & Type)
                TreeRecipeType.ActiveNode = Temp1
                TreeRecipeType.ActiveNode.Selected = True
                TreeRecipeType.ActiveNode.BringIntoView()
            Else
                MessageBox.Show("No Meal-Master formatted recipes were found in " & FileName, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' StatusBarInit resets the status bar text that was set during the import.
            StatusBarInit()
            Cursor.Current = Cursors.Default
        Catch
            ' Any failure while reading, parsing or saving ends here; the message combines the
            ' error number, its source, its description and the runtime's text for that number.
            Temp1 = "Error # " & CStr(Err().Number) & " was generated by " & _
                    Err().Source & ":" & vbCrLf & Err().Description & vbCrLf & ErrorToString(Err().Number)
            MessageBox.Show(("Importing Meal-Master Recipes." & vbCrLf) + Temp1, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
