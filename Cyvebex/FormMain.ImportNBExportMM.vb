#Region " Imports "

Imports System.IO
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Windows.Forms

#End Region

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Code taken from FormMain(1) Procedure 'Register Control' "

#End Region


    ' Public Temp Variable

    Private Sub ImportNB(ByVal XMLImport As String, ByVal FileName As String)

        ' XMLImport is "Imported Recipes" or "Imported Recipe Group"
        ' Local Variables
        Dim CurRead As Integer
        Dim NewRecipe_Cod As Integer
        Dim Recipe_Cod As Integer
        Dim Recipe_TypeRowCount As Integer
        Dim IngredientCount As Integer
        Dim Recipe_Grp_Hold As String
        Dim Recipe_Typ_Hold As String
        Dim CounterX As Integer
        Dim i As Integer
        Dim NewRow As DataRow
        Dim FoundRowDataView() As DataRowView
        Dim FoundRowData() As DataRow
        Dim tempRowData As DataRow
        Dim NewRowData As DataRow

        Try

            Dim FileRead As StreamReader
            FileRead = File.OpenText(FileName)

            Dim XMLStart As Boolean
            XMLStart = False

            CurRead = 1

            ' Is this a valid Recipe CyveBex 1 XML file
            While FileRead.Peek <> -1
                ' Test the second textline for the dsNB1XML tag
                If InStr(FileRead.ReadLine(), "dsNB1XML") = 2 And CurRead = 2 Then
                    XMLStart = True
                    Exit While                  ' is out - assume dsNB1XML tag in second line
                ElseIf CurRead = 2 Then
                    Exit While                  ' is out - assume dsNB1XML tag in second line
                End If
                CurRead += 1
            End While
            FileRead.Close()

            If Not XMLStart Then
                MessageBox.Show(FileName + " is not a valid Recipe CyveBex 1.0 XML file.", "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else

                ' DoEvents lets the status bar repaint before the long read and save, and the wait
                ' cursor is set again because pumping messages can reset it.
                UltraStatusBar1.Panels("TextPanel").Text = "Please wait..."
                Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor

                ' The staging dataset is cleared first so rows left from an earlier import don't
                ' get renumbered or merged a second time.
                dsNB1XML.Clear()
                dsNB1XML.ReadXml(FileName)

                ' When the file has no such table, Tables(name) returns Nothing and .Rows throws;
                ' the empty Catch then leaves the count at 0. Later loops use 0 to mean the file
                ' has no types or no ingredients.
                Try
                    Recipe_TypeRowCount = dsNB1XML.Tables("Recipe_Type_Res").Rows.Count
                Catch
                End Try

                Try
                    IngredientCount = dsNB1XML.Tables("Ingredient").Rows.Count
                Catch
                End Try

                Recipe_Grp_Hold = ""
                Recipe_Typ_Hold = ""

                ' A file without a "Recipe" table fails here, and the outer Catch reports the
                ' error.
                For CounterX = 0 To dsNB1XML.Tables("Recipe").Rows.Count - 1
                    Recipe_Cod = dsNB1XML.Tables("Recipe").Rows(CounterX).Item("Recipe_Cod")

                    ' Add Recipe_Type entry for newly pasted recipes not present in XML Recipe_Type
                    If XMLImport = "Imported Recipe Group" Then
                        ' Add A Recipe_Type record for new Recipe
                        If Recipe_Grp_Hold = "" And Recipe_Typ_Hold = "" Then
                            Temp3 = ImportTypeAdd()
                            Recipe_Grp_Hold = Temp3(0)
                            Recipe_Typ_Hold = Temp3(1)
                        End If

                        ' When the file carries type links, the new link is staged in dsNB1XML so
                        ' the code renumbering below can reach it. Otherwise it goes straight into
                        ' dsRecipeTypeTree, because there is no staged table to add it to.
                        If Recipe_TypeRowCount > 0 Then
                            ' Recipe_Type in XML file so look for mastching Recipe_Type record
                            Temp1 = True
                            For Temp2 = 0 To dsNB1XML.Tables("Recipe_Type_Res").Rows.Count - 1
                                Temp3 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Grp")
                                Temp4 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Typ")
                                Temp5 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Cod")
                                If Temp3 = Recipe_Grp_Hold And Temp4 = Recipe_Typ_Hold And Temp5 = Recipe_Cod Then
                                    Temp1 = False       ' Found
                                    Exit For
                                End If
                            Next
                            If CBool(Temp1) Then
                                ' Only Add if not found
                                NewRow = dsNB1XML.Tables("Recipe_Type_Res").NewRow
                                NewRow.Item("Recipe_Grp") = Recipe_Grp_Hold
                                NewRow.Item("Recipe_Typ") = Recipe_Typ_Hold
                                NewRow.Item("Recipe_Cod") = Recipe_Cod
                                dsNB1XML.Tables("Recipe_Type_Res").Rows.Add(NewRow)
                            End If
                        Else
                            ' No Recipe_Type in XML file "Add" Recipe and new Type
                            NewRowData = dsRecipeTypeTree.Tables("Recipe_Type_Res").NewRow
                            NewRowData.Item("Recipe_Grp") = Recipe_Grp_Hold
                            NewRowData.Item("Recipe_Typ") = Recipe_Typ_Hold
                            NewRowData.Item("Recipe_Cod") = Recipe_Cod
                            dsRecipeTypeTree.Tables("Recipe_Type_Res").Rows.Add(NewRowData)
                        End If

                    End If

                    ' Find returns -1 only when no recipe already in the database has this code.
                    ' On a clash, the recipe gets the smallest positive code that is free both in
                    ' the database view and in the staged file.
                    If dvRecipe.Find(Recipe_Cod) <> -1 Then
                        ' Reset New Recipe Cod Value
                        i = 1
                        ' Example: the database holds 1, 2 and 3, and the file holds 2 and 4. For
                        ' the file's recipe 2, codes 1 to 3 are taken in the view and 4 is taken
                        ' in the file, so 5 is chosen. Because the new code is written back into
                        ' the staged table, later clashes skip it too.
                        Do
                            If dvRecipe.Find(i) = -1 Then
                                ' does Recipe_Cod value used in FileName XML file and existing databse
                                FoundRowData = dsNB1XML.Tables("Recipe").Select("Recipe_Cod = '" & i & "'")
                                If FoundRowData.Length = 0 Then            ' Not Used pick this value
                                    Exit Do
                                End If
                            End If
                            i += 1
                        Loop
                        NewRecipe_Cod = i

                        dsNB1XML.Tables("Recipe").Rows(CounterX).Item("Recipe_Cod") = NewRecipe_Cod

                        ' ReSet New Recipe_Type's Code Value
                        For Temp2 = 0 To dsNB1XML.Tables("Recipe_Type_Res").Rows.Count - 1
                            If dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Cod") = Recipe_Cod Then
                                dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Cod") = NewRecipe_Cod
                            End If
                        Next
                        ' A link written straight into dsRecipeTypeTree follows the new code too.
                        If XMLImport = "Imported Recipe Group" And Recipe_TypeRowCount = 0 Then NewRowData.Item("Recipe_Cod") = NewRecipe_Cod

                        ' ReSet New Recipe_Ingredient's Code Value
                        For Temp2 = 0 To IngredientCount - 1
                            If dsNB1XML.Tables("Ingredient").Rows(Temp2).Item("Recipe_Cod") = Recipe_Cod Then
                                dsNB1XML.Tables("Ingredient").Rows(Temp2).Item("Recipe_Cod") = NewRecipe_Cod
                            End If
                        Next
                    End If

                    UltraStatusBar1.Panels("TextPanel").Text = CStr(CounterX + 1) + " " + dsNB1XML.Tables("Recipe").Rows(CounterX).Item("Recipe")
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                Next

                ' In a group import, the scan restarts after each deletion until a full pass
                ' deletes nothing. Rows from ReadXml and rows added since are in the Added state,
                ' so Delete removes them from the table and shifts the indexes. Only links to the
                ' new import type survive.
                If XMLImport = "Imported Recipe Group" Then
                    If Recipe_TypeRowCount > 0 Then
                        Do
                            Temp1 = True
                            For Temp2 = 0 To dsNB1XML.Tables("Recipe_Type_Res").Rows.Count - 1
                                Temp3 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Grp")
                                Temp4 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Typ")
                                If Temp3 <> Recipe_Grp_Hold Or Temp4 <> Recipe_Typ_Hold Then
                                    dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Delete()
                                    Temp1 = False
                                    Exit For
                                End If
                            Next
                        Loop Until Temp1
                    End If
                Else
                    ' Add any new Recipe_Type
                    For Temp2 = 0 To Recipe_TypeRowCount - 1
                        Temp3 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Grp")
                        Temp4 = dsNB1XML.Tables("Recipe_Type_Res").Rows(Temp2).Item("Recipe_Typ")
                        If dvRecipe_Group.Find(Temp3) = -1 Then
                            ' recipe group not in database Create it
                            tempRowData = dsRecipeTypeTree.Recipe_Group.NewRow
                            tempRowData.Item("Recipe_Grp") = Temp3
                            dsRecipeTypeTree.Recipe_Group.Rows.Add(tempRowData)
                            tempRowData = dsRecipeTypeTree.Recipe_Type.NewRow
                            tempRowData.Item("Recipe_Grp") = Temp3
                            tempRowData.Item("Recipe_Typ") = "(None)"
                            dsRecipeTypeTree.Recipe_Type.Rows.Add(tempRowData)
                        End If

                        FoundRowDataView = dvRecipe_Type.FindRows(New Object() {Temp3, Temp4})
                        If FoundRowDataView.Length = 0 Then
                            ' recipe type not in database Create it
                            tempRowData = dsRecipeTypeTree.Recipe_Type.NewRow
                            tempRowData.Item("Recipe_Grp") = Temp3
                            tempRowData.Item("Recipe_Typ") = Temp4
                            dsRecipeTypeTree.Recipe_Type.Rows.Add(tempRowData)
                        End If
                    Next
                End If

                UltraStatusBar1.Panels("TextPanel").Text = "Saving recipes, please wait..."
                Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor

                ' Update dsRecipe new Recipe data
                dsRecipe.Merge(dsNB1XML)
                dsRecipeTypeTree.Merge(dsNB1XML)

                DatabaseUpdate()                            ' Commit Data
                ' Clear plus AcceptChanges empties the staging set, so its rows are not merged
                ' again by the next import.
                dsNB1XML.Clear()
                dsNB1XML.AcceptChanges()

                ' The tree is rebuilt from the updated data so it shows groups and types that were
                ' just created.
                TreeRecipeTypeLoad()                    ' Reload Treeview since new Recipe_Type's were added

                ' After a group import, the node for the new type is selected. Its key is group
                ' plus type, the same key ImportTypeAdd gave the node.
                If Not Recipe_Grp_Hold = "" And Not Recipe_Typ_Hold = "" Then
                    TreeRecipeType.ActiveNode = TreeRecipeType.GetNodeByKey(Recipe_Grp_Hold + Recipe_Typ_Hold)
                Else
                    TreeRecipeType.ActiveNode = TreeRecipeType.Nodes(0)     ' All Recipes
                    ' After the For loop, CounterX equals the number of recipe rows, so 3 imported
                    ' recipes report 3.
                    MessageBox.Show(CStr(CounterX) + " CyveBex recipes were imported from " + FileName, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                TreeRecipeType.ActiveNode.Selected = True
                TreeRecipeType.ActiveNode.BringIntoView()                      ' Makes Selected Node Visible
                StatusBarInit()

            End If

            Cursor.Current = Cursors.Default

        Catch
            ' Err still describes the exception that reached this Catch, so its number, source and
            ' description are gathered into one message.
            Temp1 = "Error # " + CStr(Err.Number) + " was generated by " + Err.Source + ":" _
                         + Chr(13) + Chr(10) + Err.Description + Chr(13) + Chr(10) + ErrorToString(Err.Number)
            MessageBox.Show("Importing CyveBex XML Recipes." + Chr(13) + Chr(10) + Temp1, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

    ''' <summary>
    ''' Ensures the "Imported Recipes" group exists (tree node, group row and its "(None)" type),
    ''' then picks the first unused "Import n" type in it. It adds that type to both the tree and
    ''' dsRecipeTypeTree and returns a two-element string array of group and type. ImportNB indexes
    ''' the result late-bound through Temp3.
    ''' </summary>
    Public Function ImportTypeAdd() As Object

        Dim NewRow As DataRow
        Dim Recipe_Typ_Inc As Integer
        Dim Recipe_Grp As String
        Dim Recipe_Typ As String
        Dim tempStringArray(1) As String

        ' Import Recipe_Type is (Dynamic Tree Naming)
        Recipe_Grp = "Imported Recipes"
        Recipe_Typ_Inc = 1

        If dvRecipe_Group.Find(Recipe_Grp) = -1 Then
            ' Imported Recipe Types
            TreeRecipeType.Nodes(0).Nodes.Add(Recipe_Grp)
            dsRecipeTypeTree.Recipe_Group.AddRecipe_GroupRow(Recipe_Grp)
            NewRow = dsRecipeTypeTree.Recipe_Type.NewRow
            NewRow.Item("Recipe_Grp") = Recipe_Grp
            NewRow.Item("Recipe_Typ") = "(None)"
            dsRecipeTypeTree.Recipe_Type.Rows.Add(NewRow)
        End If

        ' Example: if "Import 1" and "Import 2" already exist in the group, the loop stops at 3
        ' and returns "Import 3". FindRows matches on the group and type pair, in that order.
        Do
            Recipe_Typ = "Import " + Trim(CStr(Recipe_Typ_Inc))
            If dvRecipe_Type.FindRows(New Object() {Recipe_Grp, Recipe_Typ}).Length = 0 Then
                Exit Do
            End If
            Recipe_Typ_Inc += 1
        Loop

        TreeRecipeType.Nodes(0).Nodes(Recipe_Grp).Nodes.Add(Recipe_Grp & Recipe_Typ, Recipe_Typ)

        NewRow = dsRecipeTypeTree.Recipe_Type.NewRow
        NewRow.Item("Recipe_Grp") = Recipe_Grp
        NewRow.Item("Recipe_Typ") = Recipe_Typ
        dsRecipeTypeTree.Recipe_Type.Rows.Add(NewRow)

        tempStringArray(0) = Recipe_Grp
        tempStringArray(1) = Recipe_Typ

        Return tempStringArray

    End Function

    ''' <summary>
    ''' Writes recipes one after another to a single Meal-Master file through WriteMM, passing each
    ''' recipe's code and the shared writer. "Selected Recipe" uses only the grid's active row. The
    ''' group and type choices use the rows the grid currently shows, and "All Recipes" uses every
    ''' row in the grid.
    ''' </summary>
    Private Sub ExportMM(ByVal RecipeSet As String, ByVal FileName As String)

        ' RecipeSet "Selected Recipe", "Selected Group", "Selected Type", "All Recipes"
        Dim i As Integer

        Cursor.Current = Cursors.WaitCursor

        Try
            Dim FileWrite As StreamWriter
            ' The writer is opened without append, so an existing file of that name is
            ' overwritten.
            FileWrite = New StreamWriter(FileName)

            ' i starts at 1 so the message reports one recipe when only the active row is written.
            i = 1

            Select Case RecipeSet

                Case "Selected Recipe"      ' only active recipe
                    WriteMM(gridRecipe.ActiveRow.Cells("Recipe_Cod").Value, FileWrite)

                Case "Selected Group", "Selected Type"      ' Visible Recipes

                    ' Visible indexes follow the grid's current filter and sort, so the export
                    ' matches what the user sees for the chosen group or type.
                    For i = 0 To gridRecipe.Rows.VisibleRowCount - 1
                        WriteMM(gridRecipe.Rows.GetRowAtVisibleIndex(i).Cells("Recipe_Cod").Value, FileWrite)
                        UltraStatusBar1.Panels("TextPanel").Text = CStr(i + 1) + " " + gridRecipe.Rows.GetRowAtVisibleIndex(i).Cells("Recipe").Text
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    Next

                Case "All Recipes"      ' All Recipes

                    For i = 0 To gridRecipe.Rows.Count - 1
                        WriteMM(gridRecipe.Rows(i).Cells("Recipe_Cod").Value, FileWrite)
                        UltraStatusBar1.Panels("TextPanel").Text = CStr(i + 1) + " " + gridRecipe.Rows(i).Cells("Recipe").Text
                        Application.DoEvents()
                        Cursor.Current = Cursors.WaitCursor
                    Next

            End Select

            ' Closing flushes the buffered text to disk before the success message is shown.
            FileWrite.Close()

            StatusBarInit()

            Cursor.Current = Cursors.Default
            ' After either loop, i equals the number of rows written; for example, 5 visible rows
            ' end with i = 5.
            MessageBox.Show(CStr(i) + " Meal-Master recipes were exported to " + FileName, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch
            ' The same error text is built as in ImportNB and kept in the shared Temp1 field.
            Temp1 = "Error # " + CStr(Err.Number) + " was generated by " + Err.Source + ":" _
                         + Chr(13) + Chr(10) + Err.Description + Chr(13) + Chr(10) + ErrorToString(Err.Number)
            MessageBox.Show("Exporting Meal-Master Recipes." + Chr(13) + Chr(10) + Temp1, "Recipe CyveBex", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try

    End Sub

End Class
