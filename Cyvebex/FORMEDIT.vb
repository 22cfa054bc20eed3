Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Drawing
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports Infragistics
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDock
Public Class FormEdit

   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

   End Sub

#Region " Global Variable Declarations "

   Public Temp1 As Object
   Public Temp2 As Object
   Public Temp3 As Object
   Public Temp4 As Object
   Public Temp5 As Object
   Public BuildingTree As Boolean
   Public ValidGridInput As Boolean = True
   Public mRecipe_Cod As Integer 'Recipe Code of Active Recipe
   Public newIngred_Num As Integer 'Ingredient Number of the blank Ingredient in the Ingredient Grid
   Private Const SpellCheckKey As Integer = 0 'License key of the spell checker

#End Region

#Region " Form Procedures "

   ''' <summary>
   ''' Runs when the dialog first opens. The order matters: FormEditDataInit must run before
   ''' RecipeDataLoad, the tree load and the ingredient load, because it sets mRecipe_Cod and, for
   ''' New or Copy, adds the rows that those loaders look up by that code. The closing Select and
   ''' Tab send the first Tab into the General panel, so focus lands on its first field.
   ''' </summary>
   Private Sub FormEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      FormEditSize() 'Set the size of the form
      FormEditDataInit() 'Initialize the data used by the form
      RecipeDataLoad() 'Load the General Data of the Recipe
      TreeRecipeTypeLoad() 'Load the Recipe Type Tree
      RecipeTypeLoad() 'Load the Recipe Type across from the Recipe Type Tree
      IngredientLoad() 'Load the Ingredient Grid
      PanelGeneral.Select() 'Select the General Panel
      SendKeys.Send(vbTab) 'Send a Tab to the General panel
   End Sub

   ''' <summary>
   ''' Multiplies the designer size by the main form's scale factors and then centers the dialog.
   ''' For example, a 600 pixel wide form with FormScaleWidth 1.25 becomes 750 pixels wide.
   ''' </summary>
   Private Sub FormEditSize()
      With Me
         .Width = .Width * MainForms.FormMain.FormScaleWidth 'Scale the Width of the Form
         .Height = .Height * MainForms.FormMain.FormScaleHeight 'Scale the Height of the Form
         .CenterToScreen()
      End With
   End Sub

   ''' <summary>
   ''' Sets mRecipe_Cod for the recipe being edited. For New and Copy it also adds the recipe row,
   ''' and for Copy the type and ingredient rows, straight into the main form's shared datasets.
   ''' Nothing here removes those rows if the dialog is later cancelled.
   ''' </summary>
   Private Sub FormEditDataInit()

      Dim dRow As DataRow
      Dim Recipe_Cod_Avail As Integer
      Dim RecipeTyp_IngRow As DataRowView()
      Dim CheckedIngRow As DataRowView()
      Dim dRow1 As DataRow
      Dim dRow2 As DataRow

      With MainForms.FormMain

         Select Case .EditMode

            Case "New", "Copy"

               'Determine which Recipe Code is free for a new or copied Recipe
               Recipe_Cod_Avail = 1
               Do While .dvRecipe.Find(Recipe_Cod_Avail) <> -1
                  Recipe_Cod_Avail = Recipe_Cod_Avail + 1
               Loop
               mRecipe_Cod = Recipe_Cod_Avail

               dRow = .dsRecipe.Recipe.NewRow
               ' A New recipe starts with empty strings rather than nulls, so RecipeDataLoad can
               ' copy every column into a text box. Servings and Scaled both start at 1.
               If .EditMode = "New" Then
                  'Initialize the new record with blanks 
                  dRow.Item("Recipe_Cod") = mRecipe_Cod
                  dRow.Item("Recipe") = ""
                  dRow.Item("Comment") = ""
                  dRow.Item("Servings") = 1
                  dRow.Item("Scaled") = 1
                  dRow.Item("Preparat") = ""
                  dRow.Item("Prep_Time") = ""
                  dRow.Item("Cook_Time") = ""
                  dRow.Item("Source") = ""
                  .dsRecipe.Recipe.Rows.Add(dRow)
               Else
                  'Find the Recipe Code of the copied Recipe for the copied and new Recipes
                  Temp1 = .dvRecipe.Find(.gridRecipe.ActiveRow.Cells("Recipe_Cod").Value)
                  If Temp1 <> -1 Then
                     'Copy the General Data of the new Recipe from the copied Recipe
                     For Temp2 = 0 To .dsRecipe.Recipe.Columns.Count - 1
                        dRow.Item(Temp2) = .dvRecipe.Item(Temp1).Item(Temp2)
                     Next
                  End If
                  'Rename the new Recipe
                  dRow.Item("Recipe_Cod") = mRecipe_Cod
                  dRow.Item("Recipe") = "Copy of " + dRow.Item("Recipe")
                  .dsRecipe.Recipe.Rows.Add(dRow)

                  'Copy the Recipe Type Tree Data of the copied Recipe to the new Recipe
                  .dvRecipe_Type_Res.Sort = "Recipe_Cod"
                  CheckedIngRow = .dvRecipe_Type_Res.FindRows(.gridRecipe.ActiveRow.Cells("Recipe_Cod").Value)
                 .dvRecipe_Type_Res.Sort = "Recipe_Grp, Recipe_Typ, Recipe_Cod" 'Sort by the variation of Recipe Code
                  ' GetUpperBound returns -1 when FindRows matches nothing, so a recipe with no
                  ' type assignments copies none.
                  If CheckedIngRow.GetUpperBound(0) <> -1 Then
                    'Insert into the Recipe Type Tree Ingredient Table a row for each Recipe Type and Recipe Code combination
                     For Temp1 = 0 To CheckedIngRow.GetUpperBound(0)
                        dRow1 = .dsRecipeTypeTree.Recipe_Type_Res.NewRow
                        dRow1.Item("Recipe_Grp") = CheckedIngRow(Temp1).Item("Recipe_Grp")
                        dRow1.Item("Recipe_Typ") = CheckedIngRow(Temp1).Item("Recipe_Typ")
                        dRow1.Item("Recipe_Cod") = mRecipe_Cod
                        .dsRecipeTypeTree.Recipe_Type_Res.Rows.Add(dRow1)
                     Next
                  End If

                  'Copy the Ingredient Data of the copied Recipe to the new Recipe
                  .dvIngredient.Sort = "Recipe_Cod"
                  RecipeTyp_IngRow = .dvIngredient.FindRows(.gridRecipe.ActiveRow.Cells("Recipe_Cod").Value) 'Find the records for the Recipe Code
                 .dvIngredient.Sort = "Recipe_Cod, Ingred_Cod" 'Sort by the variation of Recipe Code
                  If RecipeTyp_IngRow.GetUpperBound(0) <> -1 Then
                     'Insert into the Ingredient Table a row for each Ingredient of the copied Recipe code
                     For Temp1 = 0 To RecipeTyp_IngRow.GetUpperBound(0)
                        dRow2 = .dsRecipe.Ingredient.NewRow
                        'Copy the data of the Ingredient
                        With .dsRecipe.Ingredient
                           ' Every column is copied, including Ingred_Cod and Ingred_Num, so the
                           ' copy keeps the original numbering and order. Only Recipe_Cod is
                           ' changed, and because the new code was unused, the (Recipe_Cod,
                           ' Ingred_Cod) pairs stay unique.
                           For Temp2 = 0 To .Columns.Count - 1
                              dRow2.Item(Temp2) = RecipeTyp_IngRow(Temp1).Item(Temp2)
                           Next
                        End With
                        'Rename the new Recipe
                        dRow2.Item("Recipe_Cod") = mRecipe_Cod
                        .dsRecipe.Ingredient.Rows.Add(dRow2)
                     Next
                  End If
               End If

            ' Edit adds no rows. It takes the code of the row active in the main recipe grid.
            Case "Edit"
               'Store the Recipe Code in the module level variable
               mRecipe_Cod = .gridRecipe.ActiveRow.Cells("Recipe_Cod").Value

         End Select

      End With

      ' Set for all three modes, so the main form knows which recipe this dialog is working on.
      MainForms.FormMain.ActiveRecipeCode = mRecipe_Cod 'The Recipe Code of the recipe being edited

   End Sub

   ''' <summary>
   ''' Unbinds the grid first, so that clearing the filter on the shared ingredient view does not
   ''' flow back into this form's grid. Clearing the filter gives the main form its unfiltered
   ''' ingredient view back.
   ''' </summary>
   Private Sub FormEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

      With gridIngredient
         .DataSource = Nothing
      End With

      'Clear the Row Filter before leaving
      MainForms.FormMain.dvIngredient.RowFilter = ""

   End Sub

   Private Sub utmEditRecipe_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles utmEditRecipe.BeforeToolbarListDropdown
      'Abort any drop downs (implemented in the future)
      e.Cancel = True
   End Sub

   ''' <summary>
   ''' Dispatches the recipe toolbar buttons by tool key.
   ''' </summary>
   Private Sub utmEditRecipe_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles utmEditRecipe.ToolClick

      Dim ToolKey As String

      ToolKey = e.Tool.Key
      Select Case ToolKey
         Case "Spell Check"
            RecipeSpellCheck(False)
         ' The ElseIf chain with empty bodies runs the checks in order and stops at the first one
         ' that fails. Because AndAlso short-circuits, the spell check runs only when the
         ' SpellCheckOnSave parameter is set. ValidateGeneralData writes the general fields into
         ' the main recipe grid, and ValidateIngredientData removes blank ingredients and
         ' renumbers the rest. Only when both pass does the dialog close with OK.
         Case "Save"
            If CBool(MainForms.FormMain.dsParameter.Param_General.Rows.Item(0).Item("SpellCheckOnSave")) AndAlso RecipeSpellCheck(True) = False Then
            ElseIf ValidateGeneralData() = False Then
            ElseIf ValidateIngredientData() = False Then
            Else
               Cursor.Current = Cursors.WaitCursor 'Sets mouse pointer to an hour glass
               Me.DialogResult = DialogResult.OK 'Return Ok to the calling form
               Me.Close() 'Close the form
            End If

         ' Closes with Cancel and touches no data. Edits already pushed into the shared datasets
         ' stay there for the caller to deal with.
         Case "Cancel"
            Me.DialogResult = DialogResult.Cancel 'Return Cancel to the calling form
            Me.Close() 'Close the form
         Case "Help"
            ' Opens the compiled help page through hh.exe. Any failure to start it is swallowed,
            ' so a missing help viewer or help file cannot end the dialog.
            Try
               Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/add_your_own_recipes.htm")
            Catch
            End Try

      End Select

   End Sub

   ''' <summary>
   ''' Spell checks each text field in a fixed order: name, comment, prep time, cook time, source,
   ''' then every visible ingredient's description and unit, and finally the preparation text.
   ''' StringSpellCheck returns an array whose element 0 is the corrected text and element 1 a
   ''' status. The corrected text is written back before the status is tested, so corrections made
   ''' before a Cancel are kept. A Cancel focuses the field it came from and returns False, which
   ''' stops a save. IsSave only suppresses the closing message box.
   ''' </summary>
   Public Function RecipeSpellCheck(ByVal IsSave As Boolean) As Boolean

      'Initialize the Spell Check routine
      sscevbnet.SSCEVB_SetIniFile("ssce.ini")
      sscevbnet.SSCEVB_SetKey(SpellCheckKey)

      With UTEGeneralRecipeTxt
         ' Blank fields are skipped, so the checker is never started on empty or whitespace-only
         ' text.
         If .Text.Trim <> "" Then
            Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEGeneralRecipeTxt.Text)
            .Text = Temp1(0)
            If Temp1(1) = "Cancel" Then
               .Focus()
               Return False
            End If
         End If

      End With

      With UTEGeneralCommentTxt
      If .Text.Trim <> "" Then
         Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEGeneralCommentTxt.Text)
         .Text = Temp1(0)
         If Temp1(1) = "Cancel" Then
            .Focus()
            Return False
         End If
      End If

      End With

      With UTEGeneralPrepTimeTxt
      If .Text.Trim <> "" Then
         Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEGeneralPrepTimeTxt.Text)
         .Text = Temp1(0)
         If Temp1(1) = "Cancel" Then
            .Focus()
            Return False
         End If
      End If

      End With

      With UTEGeneralCookTimeTxt

         If .Text.Trim <> "" Then
            Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEGeneralCookTimeTxt.Text)
            .Text = Temp1(0)
            If Temp1(1) = "Cancel" Then
               .Focus()
               Return False
            End If
         End If

      End With

      With UTEGeneralSourceTxt
         If .Text.Trim <> "" Then
            Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEGeneralSourceTxt.Text)
            .Text = Temp1(0)
            If Temp1(1) = "Cancel" Then
               .Focus()
               Return False
            End If
         End If

      End With

      ' Walks the rows in display order, checking each row's description and then its unit. The
      ' trailing blank row is skipped by the blank test. UpdateData commits every correction to
      ' the bound ingredient view straight away.
      For Temp2 = 0 To gridIngredient.Rows.VisibleRowCount - 1
         With gridIngredient.Rows.GetRowAtVisibleIndex(Temp2)
            If .Cells("Food_Descr").Text.Trim <> "" Then
               Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, .Cells("Food_Descr").Text)
               .Cells("Food_Descr").Value = Temp1(0)
               gridIngredient.UpdateData()
               ' On Cancel the grid takes focus and the offending cell is activated, so the user
               ' lands on the text the checker stopped at.
               If Temp1(1) = "Cancel" Then
                  gridIngredient.Focus()
                  .Cells("Food_Descr").Activate()
                  Return False
               End If
            End If
         End With

         With gridIngredient.Rows.GetRowAtVisibleIndex(Temp2)
            If .Cells("Unit").Text.Trim <> "" Then
               Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, .Cells("Unit").Text)
               .Cells("Unit").Value = Temp1(0)
               gridIngredient.UpdateData()
               If Temp1(1) = "Cancel" Then
                  gridIngredient.Focus()
                  .Cells("Unit").Activate()
                  Return False
               End If
            End If
         End With

      Next

      With UTEPreparationTxt
            If .Text.Trim <> "" Then
               Temp1 = General_Function_Library.StringSpellCheck(Me.Handle, UTEPreparationTxt.Text)
               .Text = Temp1(0)
               If Temp1(1) = "Cancel" Then
                  .Focus()
                  Return False
               End If
            End If
      End With

      If IsSave = False Then
         MessageBox.Show("Recipe Spell Check finished.", "Recipe Spell Check", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

      Return True

   End Function

   ''' <summary>
   ''' Fills the general fields and the servings editor from the recipe row for mRecipe_Cod. For New
   ''' that row holds the blanks added in FormEditDataInit, and for Copy it holds the copied values.
   ''' If the code is not found, the fields and the caption keep their designer values.
   ''' </summary>
   Private Sub RecipeDataLoad()

      'Load the General Data of the Recipe
      With MainForms.FormMain

         Temp1 = .dvRecipe.Find(mRecipe_Cod)
         If Temp1 <> -1 Then
            UTEGeneralRecipeTxt.Text = .dvRecipe.Item(Temp1).Item("Recipe")
            UTEGeneralCommentTxt.Text = .dvRecipe.Item(Temp1).Item("Comment").ToString
            UTEGeneralPrepTimeTxt.Text = .dvRecipe.Item(Temp1).Item("Prep_Time").ToString
            UTEGeneralCookTimeTxt.Text = .dvRecipe.Item(Temp1).Item("Cook_Time").ToString
            UTEGeneralSourceTxt.Text = .dvRecipe.Item(Temp1).Item("Source").ToString
            UTEPreparationTxt.Text = .dvRecipe.Item(Temp1).Item("Preparat").ToString
            UMEIngredientsServings.Value = .dvRecipe.Item(Temp1).Item("Servings")
        'Place the current Recipe Name in the form caption
        Me.Text = .EditMode & " Recipe: " & UTEGeneralRecipeTxt.Text
         End If

      End With

   End Sub

   ''' <summary>
   ''' The caption is refreshed only after validation, so it is not rewritten on every keystroke.
   ''' </summary>
   Private Sub UTEGeneralRecipeTxt_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles UTEGeneralRecipeTxt.Validated
      'Wait until the edit to the Recipe Name is completed before updating the caption bar
      Me.Text = MainForms.FormMain.EditMode & " Recipe: " & UTEGeneralRecipeTxt.Text
   End Sub

   ''' <summary>
   ''' The same Enter handling is used on every single-line general field. Enter sends a Tab, which
   ''' moves focus on in tab order.
   ''' </summary>
   Private Sub UTEGeneralRecipeTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEGeneralRecipeTxt.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      If e.KeyChar = ChrW(13) Then
         SendKeys.Send(vbTab)
      End If
   End Sub

   Private Sub UTEGeneralCommentTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEGeneralCommentTxt.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      If e.KeyChar = ChrW(13) Then
         SendKeys.Send(vbTab)
      End If
   End Sub

   Private Sub UTEGeneralPrepTimeTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEGeneralPrepTimeTxt.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      If e.KeyChar = ChrW(13) Then
         SendKeys.Send(vbTab)
      End If
   End Sub

   Private Sub UTEGeneralCookTimeTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEGeneralCookTimeTxt.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      If e.KeyChar = ChrW(13) Then
         SendKeys.Send(vbTab)
      End If
   End Sub

   ''' <summary>
   ''' The source field is the last general field, so Enter or Tab jumps to the servings editor on
   ''' the ingredients panel. Marking the key handled stops it reaching that editor.
   ''' </summary>
   Private Sub UTEGeneralSourceTxt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTEGeneralSourceTxt.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      'Handle the Enter key
      If e.KeyChar = ChrW(13) Or e.KeyChar = ChrW(9) Then
         PanelIngredients.Select()
         UMEIngredientsServings.Focus()
         e.Handled = True 'Canceling Enter key press so it doesn't auto-expand the dropdown that opens next
      End If
   End Sub

   ''' <summary>
   ''' Trims the recipe name in place and rejects an empty one. This is the only failure it reports.
   ''' Otherwise it writes all general fields into the main recipe grid row and commits them with
   ''' UpdateData, so the data is already stored by the time this returns True. StringPack is
   ''' applied to the short fields, while the multi-line preparation text is stored as typed.
   ''' </summary>
   Private Function ValidateGeneralData()

      'Check the General Data Section for any data restraint errors
      UTEGeneralRecipeTxt.Text = Trim(UTEGeneralRecipeTxt.Text)
      If UTEGeneralRecipeTxt.Text = "" Then
         UTEGeneralRecipeTxt.Focus()
         MessageBox.Show("Please type a name for the Recipe", MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, MessageBoxIcon.Information)
         Return False
      End If
      With MainForms.FormMain
         Temp1 = .dvRecipe.Find(mRecipe_Cod)
         If Temp1 <> -1 Then
            ' The position returned by the view's Find is used as the grid row's list index, so
            ' both must refer to the same ordering of dvRecipe.
            With .gridRecipe.Rows.GetRowWithListIndex(Temp1)
               .Cells("Recipe").Value = General_Function_Library.StringPack(UTEGeneralRecipeTxt.Text)
               .Cells("Comment").Value = General_Function_Library.StringPack(UTEGeneralCommentTxt.Text)
               .Cells("Prep_Time").Value = General_Function_Library.StringPack(UTEGeneralPrepTimeTxt.Text)
               .Cells("Cook_Time").Value = General_Function_Library.StringPack(UTEGeneralCookTimeTxt.Text)
               .Cells("Source").Value = General_Function_Library.StringPack(UTEGeneralSourceTxt.Text)
               .Cells("Preparat").Value = UTEPreparationTxt.Text
               .Cells("Servings").Value = UMEIngredientsServings.Value
               ' Scaled is set from servings only for a New recipe. Copies and edits keep their
               ' existing Scaled value.
               If MainForms.FormMain.EditMode = "New" Then
                  .Cells("Scaled").Value = UMEIngredientsServings.Value
               End If
            End With
            .gridRecipe.UpdateData()
         End If
      End With
      Return True

   End Function

   ''' <summary>
   ''' Rebuilds the check tree. It has a root node, a level-1 node per recipe group, and level-2
   ''' nodes for the group's types. A node is checked when dvRecipe_Type_Res has a matching row for
   ''' this recipe. BuildingTree stays True throughout, so setting CheckedState here does not reach
   ''' TreeRecipeType_AfterCheck and add duplicate rows.
   ''' </summary>
   Private Sub TreeRecipeTypeLoad()

      Dim Cntr1 As Integer
      Dim Cntr2 As Integer
      Dim RecipeTyp_Grp As String
      Dim RecipeTyp_Typ As String
      Dim SearchKeys() As Object
      Dim SearchKeys1() As Object

      'Load the Recipe Type tree, data grid, and the selected items based on the current recipe type assignment
      BuildingTree = True

      With TreeRecipeType
         .Nodes.Clear()
         ' Nodes are sorted ascending while they are added. Sorting is switched off afterwards, so
         ' later changes leave the order alone.
         .Override.Sort = SortType.Ascending
         .Nodes.Add("All Recipes")
         With MainForms.FormMain
            'Add the Recipe Type Tree Items
            For Cntr1 = 0 To .dvRecipe_Group.Count - 1
               RecipeTyp_Grp = .dvRecipe_Group.Item(Cntr1).Item("Recipe_Grp") 'Insert groups
               Temp1 = TreeRecipeType.Nodes(0).Nodes.Add(RecipeTyp_Grp)
               ' Assignment to a whole group is stored as a row whose type is "(None)". Find with
               ' a three-element key needs dvRecipe_Type_Res sorted as Recipe_Grp, Recipe_Typ,
               ' Recipe_Cod.
               SearchKeys = {RecipeTyp_Grp, "(None)", mRecipe_Cod}
               If .dvRecipe_Type_Res.Find(SearchKeys) <> -1 Then
                  Temp1.CheckedState = CheckState.Checked
                  'Before exiting, scroll down so the last record is visible
                  Temp1.BringIntoView()
               End If
               ' Scans every type row for each group and keeps only the group's own rows. "(None)"
               ' rows are left out because they stand for the group node itself.
               For Cntr2 = 0 To .dvRecipe_Type.Count - 1
                  RecipeTyp_Typ = .dvRecipe_Type.Item(Cntr2).Item("Recipe_Grp")
                  If RecipeTyp_Grp = RecipeTyp_Typ Then
                     RecipeTyp_Typ = .dvRecipe_Type.Item(Cntr2).Item("Recipe_Typ")
                     If RecipeTyp_Typ <> "(None)" Then
                        ' The node key joins group and type, so types that share a name in
                        ' different groups still get distinct keys.
                        Temp1 = TreeRecipeType.Nodes(0).Nodes.Item(Cntr1).Nodes.Add(RecipeTyp_Grp & RecipeTyp_Typ, RecipeTyp_Typ) 'Insert types
                        SearchKeys1 = {RecipeTyp_Grp, RecipeTyp_Typ, mRecipe_Cod}
                        If .dvRecipe_Type_Res.Find(SearchKeys1) <> -1 Then
                           Temp1.CheckedState = CheckState.Checked
                           'Before exiting, scroll down so the last record is visible
                           Temp1.BringIntoView()
                        End If
                     End If
                  End If
               Next
            Next
         End With
         .Override.Sort = SortType.None
         ' Expands the root so the groups show. Checked nodes were already scrolled into view as
         ' they were set.
         .Nodes(0).Expanded = True

      End With
      BuildingTree = False

   End Sub

   ''' <summary>
   ''' Rebuilds the two labels beside the tree as parallel line lists, one line per assignment row
   ''' for this recipe. A group-only assignment adds an empty line to the type label so the lines
   ''' stay aligned. With rows (Desserts, (None)) and (Desserts, Cakes), the group label reads
   ''' "Desserts" twice, and the type label reads an empty line, then "Cakes".
   ''' </summary>
   Private Sub RecipeTypeLoad()

      'Clear the GroupOf and TypeOf text
      lblGeneralRecipeGrpVal.Text = ""
      lblGeneralRecipeTypVal.Text = ""

      'Add the names of the each Group and Type of Recipe that contains the current Recipe 
      With MainForms.FormMain
         ' Scans the whole view and compares the code on each row, so the result does not depend
         ' on how the view is sorted.
         For Temp1 = 0 To .dvRecipe_Type_Res.Count - 1
            If .dvRecipe_Type_Res.Item(Temp1).Item("Recipe_Cod") = mRecipe_Cod Then
               lblGeneralRecipeGrpVal.Text += .dvRecipe_Type_Res.Item(Temp1).Item("Recipe_Grp") + vbCrLf
               If .dvRecipe_Type_Res.Item(Temp1).Item("Recipe_Typ") = "(None)" Then
                  lblGeneralRecipeTypVal.Text += vbCrLf
               Else
                  lblGeneralRecipeTypVal.Text += .dvRecipe_Type_Res.Item(Temp1).Item("Recipe_Typ") + vbCrLf
               End If

            End If
         Next
      End With

   End Sub

   ''' <summary>
   ''' Turns a user check or uncheck into an insert or delete in dvRecipe_Type_Res, then refreshes
   ''' the labels. Changes made while BuildingTree is True are ignored. The root node at level 0
   ''' matches neither case, so checking it stores nothing.
   ''' </summary>
   Private Sub TreeRecipeType_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles TreeRecipeType.AfterCheck

      Dim dRow As DataRow
      Dim dRow2 As DataRow
      Dim SearchKeys() As Object
      Dim SearchKeys2() As Object

      'Store the new (un)checked Recipe Types in the recipe Type Result table
      If BuildingTree = False Then
         Select Case e.TreeNode.Level
            ' A group node is stored with type "(None)".
            Case 1
               If e.TreeNode.CheckedState = CheckState.Checked Then
                  dRow = MainForms.FormMain.dsRecipeTypeTree.Recipe_Type_Res.NewRow
                  dRow.Item("Recipe_Grp") = e.TreeNode.Text
                  dRow.Item("Recipe_Typ") = "(None)"
                  dRow.Item("Recipe_Cod") = mRecipe_Cod
                  MainForms.FormMain.dsRecipeTypeTree.Recipe_Type_Res.Rows.Add(dRow)
               Else
                  SearchKeys = {e.TreeNode.Text, "(None)", mRecipe_Cod}
                  Temp1 = MainForms.FormMain.dvRecipe_Type_Res.Find(SearchKeys)
                  ' Deleting only happens when the row exists, so unchecking a node with no stored
                  ' row does nothing.
                  If Temp1 <> -1 Then MainForms.FormMain.dvRecipe_Type_Res.Delete(Temp1)
               End If

            ' A type node takes its group from the parent node's text.
            Case 2
               If e.TreeNode.CheckedState = CheckState.Checked Then
                  dRow2 = MainForms.FormMain.dsRecipeTypeTree.Recipe_Type_Res.NewRow
                  dRow2.Item("Recipe_Grp") = e.TreeNode.Parent.Text
                  dRow2.Item("Recipe_Typ") = e.TreeNode.Text
                  dRow2.Item("Recipe_Cod") = mRecipe_Cod
                  MainForms.FormMain.dsRecipeTypeTree.Recipe_Type_Res.Rows.Add(dRow2)
               Else
                  SearchKeys2 = {e.TreeNode.Parent.Text, e.TreeNode.Text, mRecipe_Cod}
                  Temp1 = MainForms.FormMain.dvRecipe_Type_Res.Find(SearchKeys2)
                  If Temp1 <> -1 Then MainForms.FormMain.dvRecipe_Type_Res.Delete(Temp1)
               End If

         End Select

         'Reload of Recipe Types based on checked/unchecked items
         RecipeTypeLoad()
      End If

   End Sub

   ''' <summary>
   ''' Filters the shared ingredient view to this recipe and binds the grid to it. It adds three
   ''' unbound columns: a Change button, the linked food's name and the linked weight's description.
   ''' It then shows and arranges seven columns, fills the unbound cells from the food tables, and
   ''' appends the blank entry row. FormEdit_Closing clears the filter again.
   ''' </summary>
   Private Sub IngredientLoad()

     'Put a filter placing only the current recipes Ingredients in the Ingredient View and loading the grid
      MainForms.FormMain.dvIngredient.RowFilter = "Recipe_Cod = '" & mRecipe_Cod & "'"
      gridIngredient.DataSource = MainForms.FormMain.dvIngredient
     ' Sorting on Ingred_Num makes display order follow the ingredient numbers. The move, delete
     ' and renumber code depends on that.
     gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").SortIndicator = Win.UltraWinGrid.SortIndicator.Ascending

      'Add columns that don't exist in the original query
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Add("Change")
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Add("Descript")
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Add("Food")
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").DataType = GetType(String)
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food").DataType = GetType(String)
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Descript").DataType = GetType(String)

      'Format the button fields
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").Style = Win.UltraWinGrid.ColumnStyle.Button
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").ButtonDisplayStyle = ButtonDisplayStyle.Always
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").CellAppearance.BackColor = System.Drawing.Color.LemonChiffon
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food").CellAppearance.BackColor = System.Drawing.Color.LemonChiffon
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Descript").CellAppearance.BackColor = System.Drawing.Color.LemonChiffon
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").Header.Appearance.BackColor = System.Drawing.Color.LemonChiffon
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food").Header.Appearance.BackColor = System.Drawing.Color.LemonChiffon
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Descript").Header.Appearance.BackColor = System.Drawing.Color.LemonChiffon
     ' The linked food columns cannot be typed into. They change only through the link dialog.
     gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food").CellActivation = Activation.NoEdit
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Descript").CellActivation = Activation.NoEdit

      'Hide all of the fields 
      For Temp1 = 0 To gridIngredient.DisplayLayout.Bands.Item(0).Columns.Count - 1
         gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(Temp1).Hidden = True
      Next

      Dim fieldNames() As String = {"Ingred_Num", "Food_Descr", "Unit", "Fraction", "Change", "Food", "Descript"}
      'Format, and make visible and give an order the apropriate fields
      For Temp1 = 0 To 6
        gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(fieldNames(Temp1)).Hidden = False
        gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(fieldNames(Temp1)).Header.VisiblePosition = Temp1
        gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(fieldNames(Temp1)).Header.Appearance.TextHAlign = Win.HAlign.Left
        gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(fieldNames(Temp1)).CellAppearance.TextHAlign = Win.HAlign.Left
        gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item(fieldNames(Temp1)).Nullable = Infragistics.Win.UltraWinGrid.Nullable.Null
      Next

     'Format the Ingred_Num column header
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").Header.Appearance.TextHAlign = HAlign.Right
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").CellAppearance.TextHAlign = HAlign.Right
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").CellActivation = Activation.NoEdit

      'Add an icon to the Food_Descr column
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Food_Descr").CellAppearance.Image() = ImageList1.Images.Item(6)

      'Change each column's header's caption
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").Header.Caption = "#"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Food_Descr").Header.Caption = "Your Ingredient"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Unit").Header.Caption = "Your Unit"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Fraction").Header.Caption = "Quantity"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Change").Header.Caption = "Nutrient"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Food").Header.Caption = "Nutrient DB Ingredient"
      gridIngredient.DisplayLayout.Bands.Item(0).Columns.Item("Descript").Header.Caption = "Nutrient DB Unit"

      'Make the appropriate widths for the Fields
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").Width = 30
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food_Descr").Width = 180
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Unit").Width = 100
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Fraction").Width = 60
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Change").Width = 50
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Food").Width = 180
      gridIngredient.DisplayLayout.Bands.Item(0).Columns("Descript").Width = 100

      ' With AutoFitColumns on, the widths above act as proportions scaled to the grid's width.
      gridIngredient.DisplayLayout.AutoFitColumns = True

      With gridIngredient

         ' Only rows that already exist get the Change caption here. The blank row receives it in
         ' gridIngredient_AfterCellUpdate once it is first edited.
         For Temp1 = 0 To .Rows.Count - 1
            .Rows(Temp1).Cells("Change").Value = "Change"
            With MainForms.FormMain
               ' dvFood is searched by Food_Code, and dvWeight by Food_Code and Sequence. These
               ' are the sorts FoodLink restores after the link dialog closes. A code with no
               ' match leaves the cell empty, as with the 0 code of a blank row.
               Temp2 = .dvFood.Find(gridIngredient.Rows.Item(Temp1).Cells("Food_Code").Value)
               If Temp2 <> -1 Then
                  gridIngredient.Rows.Item(Temp1).Cells("Food").Value = .dvFood.Item(Temp2).Item("Food")
               End If
               Temp2 = .dvWeight.Find(New Object() {gridIngredient.Rows.Item(Temp1).Cells("Food_Code").Value, gridIngredient.Rows.Item(Temp1).Cells("Sequence").Value})
               If Temp2 <> -1 Then
                  gridIngredient.Rows.Item(Temp1).Cells("Descript").Value = .dvWeight.Item(Temp2).Item("Descript")
               End If
            End With
         Next

         'Add a blank row for a new ingredients
         Call IngredientAddNew()

         'Select the First Row and set focus to its first editable Cell
         If .Rows.VisibleRowCount > 0 Then
            .Rows.GetRowAtVisibleIndex(0).Activate()
            .ActiveRowScrollRegion.ScrollRowIntoView(.ActiveRow)
            .ActiveRow.Cells.Item("Food_Descr").Activate()
         End If

         'Clear "You can Add or Edit Ingredients for the recipe vaule" if blank row displayed
         If .Rows.VisibleRowCount = 1 Then
            lblIngredients3.Text = ""
         End If

         Call MakeEnterActLikeTab(gridIngredient) 'Enable use of Enter key during Edit of Cells

      End With

   End Sub

   Private Sub utmEditIngredient_BeforeToolbarListDropdown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.BeforeToolbarListDropdownEventArgs) Handles utmEditIngredient.BeforeToolbarListDropdown
      'Abort any drop downs
      e.Cancel = True
   End Sub

   ''' <summary>
   ''' Dispatches the ingredient toolbar buttons. Copy, Move Up, Move Down and Delete all ignore the
   ''' blank entry row, which is the row whose number equals newIngred_Num.
   ''' </summary>
   Private Sub utmEditIngredient_ToolClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinToolbars.ToolClickEventArgs) Handles utmEditIngredient.ToolClick

      Dim ToolKey As String

      ToolKey = e.Tool.Key
      Select Case ToolKey
         Case "Copy"
            'Copy the info of the selected Row to a a new row inserted later on the Grid
            If gridIngredient.ActiveRow.Cells("Ingred_Num").Value <> newIngred_Num Then
               Dim OriginalIngred_Num As Integer
               Dim CopyIngred_Num As Integer

               OriginalIngred_Num = CInt(gridIngredient.ActiveRow.Cells("Ingred_Num").Value)
               CopyIngred_Num = Me.newIngred_Num

               Call IngredientAddNew()

               ' One pass finds the source row's index and activates the target row. The copy
               ' below reads from the source and writes into the active row.
               For Temp1 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                  If gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = OriginalIngred_Num Then
                     Temp2 = gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Index
                  ElseIf gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = CopyIngred_Num Then
                     gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Activate()
                  End If

               Next

               gridIngredient.ActiveRow.Cells("Food_Code").Value = gridIngredient.Rows.Item(Temp2).Cells("Food_Code").Value
               gridIngredient.ActiveRow.Cells("Sequence").Value = gridIngredient.Rows.Item(Temp2).Cells("Sequence").Value
               gridIngredient.ActiveRow.Cells("Quantity").Value = gridIngredient.Rows.Item(Temp2).Cells("Quantity").Value
               gridIngredient.ActiveRow.Cells("Food_Descr").Value = gridIngredient.Rows.Item(Temp2).Cells("Food_Descr").Value
               gridIngredient.ActiveRow.Cells("Unit").Value = gridIngredient.Rows.Item(Temp2).Cells("Unit").Value
               gridIngredient.ActiveRow.Cells("Fraction").Value = gridIngredient.Rows.Item(Temp2).Cells("Fraction").Value
               gridIngredient.ActiveRow.Cells("Change").Value = gridIngredient.Rows.Item(Temp2).Cells("Change").Value
               gridIngredient.ActiveRow.Cells("Food").Value = gridIngredient.Rows.Item(Temp2).Cells("Food").Value
               gridIngredient.ActiveRow.Cells("Descript").Value = gridIngredient.Rows.Item(Temp2).Cells("Descript").Value

               'Set focus to the Food_Descr column
               gridIngredient.ActiveRow.Cells("Food_Descr").Activate()
               gridIngredient.ActiveCell.Selected = True

               gridIngredient.UpdateData()

            End If
         Case "Move Up"
            'Move the selected Row Up one Row in the grid and change the Ingred_Num numbers
            If gridIngredient.ActiveRow.Cells("Ingred_Num").Value <> newIngred_Num Then
               ' The first visible row has nothing above it, so it cannot move up.
               If gridIngredient.ActiveRow.Index <> gridIngredient.Rows.GetRowAtVisibleIndex(0).Index Then
                  Dim rowIngredient_Num As Integer
                  rowIngredient_Num = gridIngredient.ActiveRow.Cells("Ingred_Num").Value

                  gridIngredient.ActiveRow.Cells("Ingred_Num").Value = 0 'Temporary value between existing values
                  For Temp1 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                     If gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num - 1 Then
                        gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num
                        Exit For
                     End If
                  Next

                  For Temp1 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                     If gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = 0 Then
                        gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num - 1
                        gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Activate()
                        Exit For
                     End If
                  Next
                  gridIngredient.UpdateData()
                  'Sort by Ingred_Num again and keep the row selected
                  gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").SortIndicator = Win.UltraWinGrid.SortIndicator.Ascending
                  gridIngredient.ActiveRow.Selected = True
                  gridIngredient.ActiveRowScrollRegion.ScrollRowIntoView(gridIngredient.ActiveRow)
               End If
            End If

         Case "Move Down"
            'Move the selected Row Down one Row in the grid and change the Ingred_Num numbers
            If gridIngredient.ActiveRow.Cells("Ingred_Num").Value < newIngred_Num - 1 Then
               Dim rowIngredient_Num As Integer
               rowIngredient_Num = gridIngredient.ActiveRow.Cells("Ingred_Num").Value

               ' This uses the same placeholder swap as Move Up, here with the row numbered one
               ' more. Moving 2 down: 2 becomes 0, 3 becomes 2, and then 0 becomes 3.
               gridIngredient.ActiveRow.Cells("Ingred_Num").Value = 0 'Temporary value between existing values
               For Temp1 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                  If gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num + 1 Then
                     gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num
                     Exit For
                  End If
               Next

               For Temp1 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                  If gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = 0 Then
                     gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Cells("Ingred_Num").Value = rowIngredient_Num + 1
                     gridIngredient.Rows.GetRowAtVisibleIndex(Temp1).Activate()
                     Exit For
                  End If
               Next

               gridIngredient.UpdateData()
               'Sort by Ingred_Num again and keep the row selected
               gridIngredient.DisplayLayout.Bands.Item(0).Columns("Ingred_Num").SortIndicator = Win.UltraWinGrid.SortIndicator.Ascending
               gridIngredient.ActiveRow.Selected = True
               gridIngredient.ActiveRowScrollRegion.ScrollRowIntoView(gridIngredient.ActiveRow)
            End If

         ' The default button is No. The row is found through the view by its fixed key
         ' (Recipe_Cod, Ingred_Cod) rather than by its display number.
         Case "Delete"
            'Delete the currently selected Row and decrement all of the Ingredient numbers of all later Rows
            If gridIngredient.ActiveRow.Cells("Ingred_Num").Value <> newIngred_Num Then

               If MessageBox.Show(gridIngredient.ActiveRow.Cells("Food_Descr").Text & " Ingredient will be deleted. Are you sure?", _
                                  MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                  Dim SearchKeys() As Object = {mRecipe_Cod, gridIngredient.ActiveRow.Cells("Ingred_Cod").Value}
                  With MainForms.FormMain
                     Temp2 = .dvIngredient.Find(SearchKeys) 'Locate the currently selected record in the view
                     If Temp2 <> -1 Then
                        .dvIngredient.Delete(Temp2)
                        'Decrement the Ingred_Num of the following Rows
                        For Temp3 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                           gridIngredient.Rows.GetRowAtVisibleIndex(Temp3).Cells("Ingred_Num").Value = Temp3 + 1
                        Next
                        gridIngredient.UpdateData()
                        'Select the first row and set focus to its first editable Cell
                        gridIngredient.Rows.GetRowAtVisibleIndex(0).Activate()
                        gridIngredient.ActiveRow.Cells("Food_Descr").Activate()
                        newIngred_Num = newIngred_Num - 1
                     End If
                  End With
               End If
            End If

         Case "Units"
            ' Opens the units dialog modally and disposes it once it closes.
            Dim FormUnit As New FormUnit
            FormUnit.ShowDialog(Me)
            FormUnit.Dispose()

      End Select

   End Sub

   ''' <summary>
   ''' Enter in the servings editor moves on in tab order, just as in the general fields.
   ''' </summary>
   Private Sub UMEIngredientsServings_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UMEIngredientsServings.KeyPress
      'Disable accidental use of Enter, put focus on the next control
      If e.KeyChar = ChrW(13) Then
         SendKeys.Send(vbTab)
      End If
   End Sub

   ''' <summary>
   ''' Appends the blank entry row for this recipe. Ingred_Cod is the fixed key and takes the
   ''' smallest value not yet used by this recipe: with codes 1, 2 and 4 it picks 3. Ingred_Num is
   ''' the display position and is one past the current visible row count, so the blank row sorts
   ''' last. The Find assumes dvIngredient is sorted Recipe_Cod, Ingred_Cod.
   ''' </summary>
   Private Sub IngredientAddNew()
      'Add each Row to the Ingridient data set for the active recipe, that is not already in the dataset
      Dim SearchKeys() As Object
      Dim rowRecipe_Num As Integer
      Dim dRow As DataRow

      rowRecipe_Num = 1
      Do
         SearchKeys = {mRecipe_Cod, rowRecipe_Num}
         If MainForms.FormMain.dvIngredient.Find(SearchKeys) = -1 Then Exit Do Else rowRecipe_Num += 1
      Loop

      ' The rows are counted before the new one is added. With 3 ingredients visible, the blank
      ' row gets number 4.
      newIngred_Num = gridIngredient.Rows.VisibleRowCount + 1

      dRow = MainForms.FormMain.dsRecipe.Ingredient.NewRow
      dRow.Item("Recipe_Cod") = mRecipe_Cod
      dRow.Item("Ingred_Cod") = rowRecipe_Num
      dRow.Item("Ingred_Num") = newIngred_Num
      ' Zero codes mean no food is linked yet. The empty strings give the text cells values rather
      ' than nulls.
      dRow.Item("Food_Code") = 0
      dRow.Item("Sequence") = 0
      dRow.Item("Quantity") = 0
      dRow.Item("Food_Descr") = ""
      dRow.Item("Unit") = ""
      dRow.Item("Fraction") = ""
      MainForms.FormMain.dsRecipe.Ingredient.Rows.Add(dRow)
      gridIngredient.UpdateData()

   End Sub

   ''' <summary>
   ''' Adds, for every Tab key mapping in the grid, a matching Enter mapping with the same action,
   ''' state requirements and modifier-key rules. Enter then moves between cells as Tab does, and
   ''' Shift+Enter as Shift+Tab.
   ''' </summary>
   Private Sub MakeEnterActLikeTab(ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid)

      'For a UltraGrid create Enter Key mappings that mimic the Tab mappings; done at runtime

      'Set a temp variable to store the pointer to our new key mapping
      Dim OldMapping As Win.UltraWinGrid.GridKeyActionMapping
      Dim NewMapping As Win.UltraWinGrid.GridKeyActionMapping

      For Each OldMapping In Grid.KeyActionMappings

         'If this key mapping is for the Tab key create a new mapping that is exactly
         '   like it except use an Enter key
         If OldMapping.KeyCode = Keys.Tab Then

            NewMapping = New Win.UltraWinGrid.GridKeyActionMapping( _
               Keys.Enter, _
               OldMapping.ActionCode, _
               OldMapping.StateDisallowed, _
               OldMapping.StateRequired, _
               OldMapping.SpecialKeysDisallowed, _
               OldMapping.SpecialKeysRequired)

            'Add the new Mapping to the Key Action Mappings Collection for the Grid
            Grid.KeyActionMappings.Add(NewMapping)
         End If
      Next

   End Sub

   ''' <summary>
   ''' When a cell is not being edited, arrow keys move to the neighbouring cell and open its editor
   ''' at once, so navigating always lands in edit mode. The Change button column is left to the
   ''' grid's default handling for F2 and Delete. When no cell is active, ActiveCell is Nothing, and
   ''' the exception that follows is swallowed by the Catch.
   ''' </summary>
   Private Sub gridIngredient_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles gridIngredient.KeyDown
      Try
         With gridIngredient
            If .ActiveCell.IsInEditMode = False Then
               Select Case e.KeyValue
                  Case Keys.Up 'Select Cell Up 
                     .PerformAction(UltraGridAction.AboveCell, False, False)
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                  Case Keys.Down 'Select Cell Down
                     .PerformAction(UltraGridAction.BelowCell, False, False)
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                  Case Keys.Right 'Select Cell Right
                     .PerformAction(UltraGridAction.NextCell, False, False)
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                  Case Keys.Left 'Select Cell Left
                     .PerformAction(UltraGridAction.PrevCell, False, False)
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                  Case Keys.F2 'Activate Edit of Cell
                     If .ActiveCell.Column.Key = "Change" Then Exit Sub
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                  ' Delete opens the editor and then sends a Backspace to clear the cell's
                  ' contents.
                  Case Keys.Delete 'Activate Edit of Cell and Blank Contents
                     If .ActiveCell.Column.Key = "Change" Then Exit Sub
                     e.Handled = True
                     .PerformAction(UltraGridAction.EnterEditMode, False, False)
                     SendKeys.Send(vbBack)
               End Select
            End If
         End With
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' Typing into a cell that is not being edited opens its editor and replays the character with
   ''' SendKeys, so the first keystroke lands in the cell and is not lost.
   ''' </summary>
   Private Sub gridIngredient_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles gridIngredient.KeyPress
      Try
         With gridIngredient
            If .ActiveCell.Column.Key = "Change" Then Exit Sub
            If .ActiveCell.IsInEditMode = False Then
               e.Handled = True
               .PerformAction(UltraGridAction.EnterEditMode, False, False)
               SendKeys.Send(Regex.Replace(e.KeyChar.ToString(), "[+^%~(){}\[\]]", "{$0}"))
            End If
         End With
      Catch
      End Try
   End Sub

   ''' <summary>
   ''' The grid's own prompt is turned off because the Delete tool asks first.
   ''' ValidateIngredientData also deletes blank rows, which should happen without any prompt.
   ''' </summary>
   Private Sub gridIngredient_BeforeRowsDeleted(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeRowsDeletedEventArgs) Handles gridIngredient.BeforeRowsDeleted
      'Don't display the Cancel prompt on a delete row, because we show one before deleting (better prompt)
      e.DisplayPromptMsg = False
   End Sub

   ''' <summary>
   ''' Works with BeforeCellUpdate through ValidGridInput. After a rejected fraction, leaving the
   ''' cell is cancelled once and the flag is reset, so the user stays in the cell to correct it.
   ''' </summary>
   Private Sub gridIngredient_BeforeCellDeactivate(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles gridIngredient.BeforeCellDeactivate
      'Cancel the data change if the new value is invalid
      If ValidGridInput = True Then Exit Sub
      e.Cancel = True
      ValidGridInput = True
   End Sub

   ''' <summary>
   ''' Checks only values typed in edit mode. Values set from code, such as the Quantity and
   ''' Fraction writes in AfterCellUpdate, are not checked here. A FractionToNumber result of -1
   ''' marks text that could not be parsed.
   ''' </summary>
   Private Sub gridIngredient_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles gridIngredient.BeforeCellUpdate

      'Cancel the data change if the new value is invalid
      If e.Cell.IsInEditMode Then
         If e.Cell.Column.Key = "Fraction" Then
            If General_Function_Library.FractionToNumber(e.Cell.Text) = -1 Then
               MessageBox.Show("Please type a fractional quantity." & vbCrLf & vbCrLf & _
                               "Example 1:   1 3/4   (a whole number and a fraction separated by a space)" & vbCrLf & _
                               "Example 2:   1   (a whole number)" & vbCrLf & _
                               "Example 3:   3/4   (a fraction)", _
                               MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, MessageBoxIcon.Information)
               e.Cancel = True
               ValidGridInput = False
            End If
         End If
      End If

   End Sub

   ''' <summary>
   ''' Runs only for edits the user types. Editing the last row, which is the blank row, adds a new
   ''' blank row below it. Activation is reset and the edited cell is activated again, which makes
   ''' its row active so its Change button can be captioned.
   ''' </summary>
   Private Sub gridIngredient_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridIngredient.AfterCellUpdate

      'Update the table when a Cell change is completed
      If e.Cell.IsInEditMode Then
         'Insert a new blank row if the last blank row is being edited
         If e.Cell.Row.Index = gridIngredient.GetRow(ChildRow.Last).Index Then
            Call IngredientAddNew()
            gridIngredient.ActiveRow = Nothing
            e.Cell.Activate()
            'Set the active row's[Change] button to "Change"
            gridIngredient.ActiveRow.Cells("Change").Value = "Change"
         End If
         ' The link dialog opens by itself only when the description was null or blank before this
         ' edit, meaning a newly named ingredient. Renaming an existing one does not open it.
         If e.Cell.Column.Key = "Food_Descr" Then
            gridIngredient.UpdateData()
            If IsDBNull(e.Cell.OriginalValue) Then
               Call FoodLink()
            Else
               If Trim(e.Cell.OriginalValue) = "" Then
                  Call FoodLink()
               End If
            End If
         End If
         ' Events are switched off so that writing Quantity and the normalized Fraction does not
         ' re-enter this handler. Quantity stores the numeric value, and the cell shows the
         ' normalized text, with "0" shown as empty.
         If e.Cell.Column.Key = "Fraction" Then
            Me.gridIngredient.EventManager.SetEnabled(Win.UltraWinGrid.EventGroups.AllEvents, False)  'Disable any events
            e.Cell.Row.Cells("Quantity").Value = General_Function_Library.FractionToNumber(e.Cell.Text)
            e.Cell.Value = General_Function_Library.NormalFraction(e.Cell.Text)
            If e.Cell.Value = "0" Then
               e.Cell.Value = ""
            End If
            Me.gridIngredient.EventManager.SetEnabled(Win.UltraWinGrid.EventGroups.AllEvents, True) 'Re-enable all events
         End If
      End If

   End Sub

    ''' <summary>
    ''' Handles the Change button. An unnamed ingredient gets a prompt instead of the link dialog,
    ''' because FoodLink needs a name to work with.
    ''' </summary>
    Private Sub gridIngredient_ClickCellButton(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridIngredient.ClickCellButton

        'Click a button ot view the linked food for an ingridient
        Temp1 = e.Cell.Row.Index
        With gridIngredient
            If Trim(.Rows.Item(Temp1).Cells("Food_Descr").Text) = "" Then
                .Rows.Item(Temp1).Cells("Food_Descr").Activate()
                .Rows.Item(Temp1).Cells("Food_Descr").Selected = True
                MessageBox.Show("Please type a name for Your Ingredient", MainForms.FormMain.EditMode & " Recipe", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                FoodLink()
            End If

        End With

    End Sub


    ''' <summary>
    ''' Hands the active row's six link fields to the link dialog. While it is open, dvFood and
    ''' dvWeight are sorted the way that dialog uses them. Afterwards they are set back to the
    ''' Food_Code and Food_Code, Sequence sorts that the lookups in IngredientLoad use. Only an OK
    ''' result writes the returned values back into the row, and the dialog is disposed either way.
    ''' </summary>
    Private Sub FoodLink()

        Cursor.Current = Cursors.WaitCursor
        Dim FormLink As New FormLink
        With FormLink
            .Food_Descr = gridIngredient.ActiveRow.Cells("Food_Descr").Text
            .Unit = gridIngredient.ActiveRow.Cells("Unit").Text
            .Food_Code = CInt(gridIngredient.ActiveRow.Cells("Food_Code").Value)
            .Food = gridIngredient.ActiveRow.Cells("Food").Text
            .Sequence = CInt(gridIngredient.ActiveRow.Cells("Sequence").Value)
            .Descript = gridIngredient.ActiveRow.Cells("Descript").Text
            MainForms.FormMain.dvFood.Sort = "FdGrp_Code"
            MainForms.FormMain.dvWeight.Sort = "Food_Code"
            .ShowDialog(Me) 'Display the Link form

            MainForms.FormMain.dvFood.Sort = "Food_Code"
            MainForms.FormMain.dvWeight.Sort = "Food_Code, Sequence"
            If .DialogResult = Windows.Forms.DialogResult.OK Then
                gridIngredient.ActiveRow.Cells("Food_Descr").Value = .Food_Descr()
                gridIngredient.ActiveRow.Cells("Unit").Value = .Unit()
                gridIngredient.ActiveRow.Cells("Food_Code").Value = .Food_Code()
                gridIngredient.ActiveRow.Cells("Food").Value = .Food()
                gridIngredient.ActiveRow.Cells("Sequence").Value = .Sequence()
                gridIngredient.ActiveRow.Cells("Descript").Value = .Descript()
                gridIngredient.UpdateData()
            End If

            .Dispose()

        End With

    End Sub


    ''' <summary>
    ''' Prepares the ingredient rows for saving and always returns True. Rows with a blank
    ''' description are removed, including the trailing entry row. The remaining rows are numbered 1
    ''' to n, and null Fraction and Unit values are turned into empty strings.
    ''' </summary>
    Private Function ValidateIngredientData()

        'Check the Ingredients Section for any data restraint errors
        With MainForms.FormMain
            ' Row deletion is allowed only for the length of this cleanup. Afterwards it is
            ' switched off again, so users can remove rows only through the Delete tool.
            gridIngredient.DisplayLayout.Override.AllowDelete = DefaultableBoolean.True
            ' Each deletion shifts the visible indexes, so the scan restarts from the top after
            ' every delete. It stops only after a full pass finds no blank row. With rows A,
            ' blank, B and blank, it takes three passes.
            Do
                Temp1 = True
                For Temp2 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                    'Delete all blank ingredients
                    If gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Food_Descr").Text.Trim = "" Then
                        gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Delete()
                        gridIngredient.UpdateData()
                        Temp1 = False
                        Exit For
                    End If

                Next
            Loop While Temp1 = False
            gridIngredient.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False

            'Renumber ingredients when left with gaps and make null values in Fraction and Unit blank
            For Temp2 = 0 To gridIngredient.Rows.VisibleRowCount - 1
                ' Visible order follows the old numbers, so numbering from 1 keeps the order and
                ' closes any gaps left by deleted rows.
                gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Ingred_Num").Value = Temp2 + 1
                If IsDBNull(gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Fraction").Value) Then
                    gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Fraction").Value = ""
                End If
                If IsDBNull(gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Unit").Value) Then
                    gridIngredient.Rows.GetRowAtVisibleIndex(Temp2).Cells("Unit").Value = ""
                End If
            Next
            gridIngredient.UpdateData()
        End With
        Return True

    End Function

#End Region

End Class
