Imports System.ComponentModel
Imports System.Resources
''' <summary>
''' Dialog that holds the link being edited in public fields and rebuilds four in-memory tables from
''' the food, weight and food-group views on MainForms.FormMain. The search panel and the browse
''' panel both write the chosen food and unit into the same Link fields and labels, so whichever
''' grid row was activated last is what the caller reads back after OK.
''' </summary>
Public Class FormLink

    'variable declarations
    Public Temp1, Temp2, Temp3, Temp4, Temp5 As Object
    ''' <summary>
    ''' Current database keys of the link. Every row activation in either panel rewrites them, so on
    ''' Cancel they no longer hold the values the caller passed in. A value of 0 means no food or
    ''' unit is chosen.
    ''' </summary>
    Public LinkFood_Code, LinkSequence As Integer
    ''' <summary>
    ''' Snapshot of the link keys taken in FormLinkDataInit before any grid is filled. SearchFood
    ''' and SearchWeight use it to put the existing link at the top of the results and to reselect
    ''' its unit.
    ''' </summary>
    Public OriginalLinkFood_Code, OriginalLinkSequence As Integer
    ''' <summary>
    ''' Text typed by the user for the ingredient and the unit. It is only copied back from the
    ''' editors when OK or No Link to DB passes validation.
    ''' </summary>
    Public LinkFood_Descr, LinkUnit As String
    ''' <summary>
    ''' Database description of the linked food and unit, kept equal to lblLinkFoodVal and
    ''' lblLinkDescriptVal each time a row is activated.
    ''' </summary>
    Public LinkFood, LinkDescript As String
    Public OriginalLinkFood As String
    ''' <summary>
    ''' Scratch tables that back the four grids through the dv views. Each refill clears their rows
    ''' but keeps their columns, which are added only once in the panel init routines.
    ''' </summary>
    Public dtFoodSearch As New DataTable("FoodSearch")
    Public dtWeightSearch As New DataTable("WeightSearch")
    Public dtFoodBrowse As New DataTable("FoodBrowse")
    Public dtWeightBrowse As New DataTable("WeightBrowse")
    ''' <summary>
    ''' Characters allowed to stay in a search word: the digits, A to Z, and % &amp; ' -. Any other
    ''' character is dropped from a word before it is matched.
    ''' </summary>
    Public CharList As String
    ''' <summary>
    ''' Row index of the row last ticked in each grid. The AfterRowActivate handlers use it to
    ''' untick that row before ticking the new one.
    ''' </summary>
    Public FoodSearchIndex, WeightSearchIndex As Integer
    Public FoodBrowseIndex, WeightBrowseIndex As Integer

    ''' <summary>
    ''' Builds the designer controls only. The Link fields must be set through the properties before
    ''' the form loads, because FormLink_Load reads them.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The user's own ingredient name. The caller sets it before showing the dialog and reads it
    ''' after OK; it also seeds the search text.
    ''' </summary>
    Public Property Food_Descr() As String
        Get
            Return LinkFood_Descr
        End Get
        Set(ByVal Value As String)
            LinkFood_Descr = Value
        End Set
    End Property

    ''' <summary>
    ''' The user's own unit text, handled the same way as Food_Descr.
    ''' </summary>
    Public Property Unit() As String
        Get
            Return LinkUnit
        End Get
        Set(ByVal Value As String)
            LinkUnit = Value
        End Set
    End Property
    ''' <summary>
    ''' Key of the linked nutrient database food. It is 0 after No Link to DB or when no food row is
    ''' available.
    ''' </summary>
    Public Property Food_Code() As Integer
        Get
            Return LinkFood_Code
        End Get
        Set(ByVal Value As Integer)
            LinkFood_Code = Value
        End Set
    End Property
    ''' <summary>
    ''' Database description of the linked food. It is read-only in the dialog and changes only
    ''' through grid activation.
    ''' </summary>
    Public Property Food() As String
        Get
            Return LinkFood
        End Get
        Set(ByVal Value As String)
            LinkFood = Value
        End Set
    End Property
    ''' <summary>
    ''' Sequence of the linked unit within the food's weight rows. Together with Food_Code it
    ''' identifies one weight row.
    ''' </summary>
    Public Property Sequence() As Integer
        Get
            Return LinkSequence
        End Get
        Set(ByVal Value As Integer)
            LinkSequence = Value
        End Set
    End Property
    ''' <summary>
    ''' Database description of the linked unit.
    ''' </summary>
    Public Property Descript() As String
        Get
            Return LinkDescript
        End Get
        Set(ByVal Value As String)
            LinkDescript = Value
        End Set
    End Property
    ''' <summary>
    ''' The order matters. FormLinkDataInit takes the Original snapshot that SearchFood relies on,
    ''' and each panel init adds the table columns (and, for search, builds CharList) before its
    ''' first fill. BrowseFood runs last and overwrites the Link fields with the first browse row.
    ''' Selecting the search panel lets PanelLinkSearch_Enter load them back from the search grids
    ''' when focus enters that panel.
    ''' </summary>
    Private Sub FormLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Purpose: initializes the form link page
        'Inputs: sender; e
        'Retruns: None
        '
        FormSize()
        FormLinkDataInit()
        SearchPanelInit() 'initialize the search panel fields and grids
        SearchFood()
        BrowsePanelInit() 'initialize the browse panel tree and grids
        BrowseFood()
        PanelLinkSearch.Select()
    End Sub
    Private Sub FormSize()
        ' Scales the designed size by the factors kept on FormMain. For example, 648 wide times
        ' 1.25 gives 810. The form is then re-centred because its size changed.
        Me.Width = Me.Width * (MainForms.FormMain.FormScaleWidth)
        Me.Height = Me.Height * (MainForms.FormMain.FormScaleHeight)
        Me.CenterToScreen()
    End Sub
    Private Sub FormLinkDataInit()
        'Purpose: initializes all Trans record fields
        'Inputs: None
        'Retruns: None
        '
        lblLinkFoodVal.Text = LinkFood
        ' Shows the incoming link values and records the Original copies before any search or
        ' browse can change LinkFood_Code and LinkSequence.
        UTELinkFood_DescrVal.Text = LinkFood_Descr
        lblLinkDescriptVal.Text = LinkDescript
        UTELinkUnitVal.Text = LinkUnit
        OriginalLinkFood_Code = LinkFood_Code
        OriginalLinkFood = LinkFood
        OriginalLinkSequence = LinkSequence
    End Sub
    Private Sub UTELinkFood_DescrVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTELinkFood_DescrVal.KeyPress
        'Purpose: Handles simulation of Tab key press when the Enter key is pressed
        'Inputs: sender: itself; e: the KeyPressEventArgs passed by the operating system
        'Retruns: None
        '
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Turns Enter into Tab, which moves focus along the tab order. From this editor
            ' (TabIndex 1) it moves to the unit editor (TabIndex 2).
            SendKeys.Send(vbTab)
        End If
    End Sub
    Private Sub UTELinkUnitVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles UTELinkUnitVal.KeyPress
        'Purpose: Handles simulation of Tab key press when the Enter key is pressed
        'Inputs: sender: itself; e: the KeyPressEventArgs passed by the operating system
        'Retruns: None
        '
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Enter in the unit editor likewise moves on to the next control in tab order, here
            ' the Help button.
            SendKeys.Send(vbTab)
        End If
    End Sub

    Private Sub FormLink_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Purpose: cleans up objects used in this form
        'Inputs; sender: itself; e: the CancelEventArgs information passed by the runtime 
        'Retruns: None
        '
        'Detach the grids from the dataviews before the form closes.
        '
        gridFoodSearch.DataSource = Nothing
        ' Every grid is unbound while the form closes, so none of them stays attached to a
        ' DataView during teardown.
        gridWeightSearch.DataSource = Nothing
        gridFoodBrowse.DataSource = Nothing
        gridWeightBrowse.DataSource = Nothing

    End Sub

#Region " Search Routines "


    ''' <summary>
    ''' Must run exactly once. Calling it again would add duplicate columns to dtFoodSearch and
    ''' dtWeightSearch and throw.
    ''' </summary>
    Private Sub SearchPanelInit()
        'Purpose: initializes the search panel fields
        'Inputs: None
        'Retruns: None
        '
        'initialize dataview objects
        'Food
        Dim colFood_Code, colSel, colScore, colFood As DataColumn
        ' Score holds the match rank: 0 for the existing link, 1 for an exact phrase, 2 when all
        ' words match, 3 when any word matches. The grid keeps it hidden and uses it only for
        ' ordering.
        colScore = New DataColumn("Score", GetType(System.Int32))
        dtFoodSearch.Columns.Add(colScore)
        colFood_Code = New DataColumn("Food_Code", GetType(System.Int32))
        dtFoodSearch.Columns.Add(colFood_Code)
        colSel = New DataColumn("Selected", GetType(System.Boolean))
        dtFoodSearch.Columns.Add(colSel)
        colFood = New DataColumn("Food", GetType(System.String))
        colFood.MaxLength = 177
        dtFoodSearch.Columns.Add(colFood)
        dvFoodSearch.Table = dtFoodSearch
        ' Sorting the view on Food_Code is what lets dvFoodSearch.Find look up a code. SearchFood
        ' uses that lookup to avoid adding a food twice.
        dvFoodSearch.Sort = "Food_Code"
        gridFoodSearch.DataSource = dvFoodSearch
        ' Both columns get an ascending sort indicator, so the grid orders rows by Score and then
        ' by Food. The best matches therefore sit at visible index 0.
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Score").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        'column attributes
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Score").Hidden = True
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food_Code").Hidden = True
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Selected").Header.Caption = " "
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food").Header.Caption = "Nutrient DB Ingredient"
        'column widths
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Selected").Width = 5
        ' With AutoFitColumns on, the widths of 5 and 650 act as proportions scaled to the grid
        ' width. This keeps the Selected tick column narrow.
        gridFoodSearch.DisplayLayout.Bands(0).Columns("Food").Width = 650
        gridFoodSearch.DisplayLayout.AutoFitColumns = True
        'Weight
        Dim colWeight_Food_Code, colWeight_Sequence, colWeightSel, colWeightDescript As DataColumn
        colWeight_Food_Code = New DataColumn("Food_Code", GetType(System.Int32))
        dtWeightSearch.Columns.Add(colWeight_Food_Code)
        colWeight_Sequence = New DataColumn("Sequence", GetType(System.Int32))
        dtWeightSearch.Columns.Add(colWeight_Sequence)
        colWeightSel = New DataColumn("Selected", GetType(System.Boolean))
        dtWeightSearch.Columns.Add(colWeightSel)
        colWeightDescript = New DataColumn("Descript", GetType(System.String))
        colWeightDescript.MaxLength = 77
        dtWeightSearch.Columns.Add(colWeightDescript)
        dvWeightSearch.Table = dtWeightSearch
        ' The two-part sort matches the two-value key that SearchWeight passes to
        ' dvWeightSearch.Find when it reselects the original unit.
        dvWeightSearch.Sort = "Food_Code, Sequence"
        gridWeightSearch.DataSource = dvWeightSearch
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Descript").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Food_Code").Hidden = True
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Sequence").Hidden = True
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Descript").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Selected").Header.Caption = " "
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Descript").Header.Caption = "Nutrient DB Unit"
        'column widths
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Selected").Width = 5
        gridWeightSearch.DisplayLayout.Bands(0).Columns("Descript").Width = 650
        gridWeightSearch.DisplayLayout.AutoFitColumns = True
        'define character list for use in the search
        CharList = ""
        'Add numbers 0-9
        For Temp1 = 48 To 57
            ' ChrW of 48 to 57 gives the digits 0 to 9, and the next loop adds the uppercase
            ' letters. Temp1 is shared scratch, so no caller may be inside its own Temp1 loop when
            ' this runs.
            CharList = CharList & ChrW(Temp1)
        Next
        'Add letters A-Z
        For Temp1 = 65 To 90
            CharList = CharList & ChrW(Temp1)
        Next
        'Add characters '%','&"''-'
        CharList = CharList & "%"
        CharList = CharList & "&"
        CharList = CharList & "'"
        CharList = CharList & "-"
    End Sub
    ''' <summary>
    ''' Fills dtFoodSearch from the upper-cased text in the ingredient editor, activates the
    ''' top-ranked row, and then loads that food's units through SearchWeight.
    ''' </summary>
    Private Sub SearchFood()
        'Purpose: searches the Nutrient DB for Food Descriptions meeting the inclusion criteria
        'Inputs: None
        'Retruns: None
        '
        'Clear the current datatable
        dtFoodSearch.Rows.Clear()
        If OriginalLinkFood_Code <> 0 Then
            ' The existing link goes in first with Score 0, so it sorts above every match. The
            ' Find checks below also keep it from being added again at a worse score.
            Call AddFoodSearchRow(0, OriginalLinkFood_Code, False, OriginalLinkFood)
        End If
        'Parse inclusion criteria to find search terms
        'Exclude rows not meeting inclusion criteria and add rows that do meet criteria
        Dim words As Array
        Dim OpenBar As Boolean
        ' Used whole for the exact-phrase pass and split on single spaces for the word passes. For
        ' example, "Raw  Apple (1/2)" gives "RAW", "", "APPLE" and "(1/2)".
        Dim strSearchCriteria As String = Trim(UTELinkFood_DescrVal.Text.ToUpper)
        If strSearchCriteria <> "" Then
            words = strSearchCriteria.Split(CType(" ", Char))
            For Temp1 = 0 To words.GetUpperBound(0) 'loop thru words
                words(Temp1) = Trim(words(Temp1))
                'apply filter to words(Temp1)
                If words(Temp1) <> "" Then  'check words for spaces
                    ' Rebuilds the word keeping only CharList characters. For example, "(1/2)"
                    ' becomes "12" and "CHOPPED," becomes "CHOPPED". A word left empty is skipped
                    ' by both word passes.
                    Temp2 = ""
                    For Temp3 = 1 To Len(words(Temp1))
                        Temp4 = Mid(words(Temp1), Temp3, 1)
                        If InStr(CharList, Temp4, CompareMethod.Text) <> 0 Then
                            Temp2 = Temp2 + Temp4
                        End If
                    Next
                    words(Temp1) = Temp2
                End If
            Next
            'Each food record is checked by three passes in turn
            With MainForms.FormMain
                ' Each food can enter the table once, at the best score it reaches. Pass 1 runs
                ' first, so a food that matched the whole phrase is never added again at 2 or 3.
                For Temp1 = 0 To .dvFood.Count - 1
                    'Pass 1 - exact match - search Food_Descr for Exact Match (Score=1)
                    'add row to table dtFoodSearch
                    If InStr(.dvFood(Temp1)("Food"), strSearchCriteria, CompareMethod.Text) <> 0 Then
                        ' Find returns -1 when the Food_Code is not yet in dvFoodSearch. This
                        ' works only because the view is sorted on Food_Code.
                        If dvFoodSearch.Find(.dvFood(Temp1)("Food_Code")) = -1 Then
                            Call AddFoodSearchRow(1, .dvFood(Temp1)("Food_Code"), False, .dvFood(Temp1)("Food"))
                        End If
                    End If
                    'Pass 2 - inclusive words match - search Food_Descr for each word in list as they appear in the food descr
                    'add row to table dtFoodSearch
                    OpenBar = True
                    'for each word in the criteria, see if it's contained in the food descript for this particular food record
                    For Temp2 = 0 To words.GetUpperBound(0)
                        ' Empty words are ignored rather than counted as misses. For example, for
                        ' "RAW APPLE" the food "Apples, raw" contains both words and scores 2,
                        ' even though the phrase itself does not appear.
                        If words(Temp2) <> "" Then
                            'if a word is not in the description, do not add to the dtFoodSearch datatable
                            If InStr(.dvFood(Temp1)("Food"), words(Temp2), CompareMethod.Text) = 0 Then
                                ' One missing word is enough to rule out Score 2 for this food,
                                ' and the loop stops early.
                                OpenBar = False
                                Exit For
                            End If
                        End If
                    Next
                    'Added food record to the dataview because it contains all words in the inclusion criteria in the food description.
                    If OpenBar Then
                        If dvFoodSearch.Find(.dvFood(Temp1)("Food_Code")) = -1 Then
                            Call AddFoodSearchRow(2, .dvFood(Temp1)("Food_Code"), False, .dvFood(Temp1)("Food"))
                        End If
                    End If
                    'Pass 3 - individual words match - search Food_Descr for each word in list as they appear individually in the food descr
                    'add row to table dtFoodSearch
                    For Temp2 = 0 To words.GetUpperBound(0)
                        ' Any single surviving word is enough for Score 3. For example, for "RAW
                        ' APPLE" the food "Apple juice" gets 3 because it contains "APPLE".
                        If words(Temp2) <> "" Then
                            'if a word is in the description, add to the dtFoodSearch datatable
                            If InStr(.dvFood(Temp1)("Food"), words(Temp2), CompareMethod.Text) <> 0 Then
                                'only add new rows to avoid duplicates...
                                If dvFoodSearch.Find(.dvFood(Temp1)("Food_Code")) = -1 Then
                                    Call AddFoodSearchRow(3, .dvFood(Temp1)("Food_Code"), False, .dvFood(Temp1)("Food"))
                                End If
                            End If
                        End If
                    Next
                Next
            End With
        End If
        'Select the first food description and the first weight description for the original food selection
        ' or the new first record if no original link existed
        If gridFoodSearch.Rows.VisibleRowCount = 0 Then
            'food table now empty, fill weight table
            dtWeightSearch.Rows.Clear()
            ' With no results at all, every food and unit field is cleared to an unlinked state so
            ' OK cannot return a stale key.
            lblLinkFoodVal.Text = ""
            LinkFood_Code = 0
            LinkFood = lblLinkFoodVal.Text
            lblLinkDescriptVal.Text = ""
            LinkSequence = 0
            LinkDescript = lblLinkDescriptVal.Text
        Else
            'Select the new first row
            gridFoodSearch.Rows.GetRowAtVisibleIndex(0).Activate()
            ' The first visible row is ticked, selected and recorded by hand, the same way
            ' gridFoodSearch_AfterRowActivate records a row the user picks.
            gridFoodSearch.ActiveRow.Cells("Selected").Value = True
            gridFoodSearch.ActiveRow.Selected = True
            FoodSearchIndex = gridFoodSearch.ActiveRow.Index
            lblLinkFoodVal.Text = gridFoodSearch.ActiveRow.Cells("Food").Text
            LinkFood_Code = gridFoodSearch.ActiveRow.Cells("Food_Code").Value
            LinkFood = lblLinkFoodVal.Text
            ' Passing the original code makes SearchWeight try to reselect the original unit
            ' rather than take the first one.
            SearchWeight(OriginalLinkFood_Code)
        End If
    End Sub

    Private Sub AddFoodSearchRow(ByVal Score As Integer, ByVal Food_Code As Integer, _
        ByVal Selected As Boolean, ByVal Food As String)
        'Purpose: adds a row to the dtFoodSearch DataTable
        'Inputs: Score - whether it met Exact Match criteria (1), Contained Words match (2) or
        ' individual word match (3);
        ' Food_Code - key value for record;
        ' Selected=whether item is selected on the UI form (True, False);
        ' Food - Food_Descr from the NutraDB
        'Retruns: None
        '
        'create the datatable row
        Dim drFoodSearch As DataRow
        ' Rows are added to the table only. dvFoodSearch picks them up and re-sorts them by
        ' itself, which is what the Find calls in SearchFood depend on.
        drFoodSearch = dtFoodSearch.NewRow()
        'Load datatable row values
        drFoodSearch("Score") = Score
        drFoodSearch("Food_Code") = Food_Code
        drFoodSearch("Selected") = Selected
        drFoodSearch("Food") = Food
        'add to the datatable
        dtFoodSearch.Rows.Add(drFoodSearch)
        ' No need to add the dataview, it maintains dynamic linkage to the datatable when changes are made to that data.
    End Sub

    Private Sub gridFoodSearch_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridFoodSearch.AfterRowActivate
        'Purpose: update the grid and variables with the new selected row info
        'Inputs: sender is itself, e is the argument data passed by the operating system 
        'Retruns: None
        '
        'clear the last Food_Code selected
        Try
            ' The stored index may no longer exist after the table was cleared and refilled. For
            ' example, index 5 after a search that returned 3 rows throws, and the error is
            ' ignored so the new row can still be ticked.
            gridFoodSearch.Rows(FoodSearchIndex).Cells("Selected").Value = False
        Catch
        End Try
        'find the new Food_Code selected
        gridFoodSearch.ActiveRow.Cells("Selected").Value = True
        FoodSearchIndex = gridFoodSearch.ActiveRow.Index

        'set variable values based on new activation row selected
        lblLinkFoodVal.Text = gridFoodSearch.ActiveRow.Cells("Food").Text
        LinkFood_Code = gridFoodSearch.ActiveRow.Cells("Food_Code").Value
        LinkFood = lblLinkFoodVal.Text
        ' Going back to the original food restores its original unit. Any other food starts on its
        ' first unit.
        If gridFoodSearch.ActiveRow.Cells("Food_Code").Value = OriginalLinkFood_Code Then
            'select weight descript the same as the original
            SearchWeight(OriginalLinkFood_Code)
        Else
            'select weight descript, first record or none
            SearchWeight(0)
        End If

    End Sub
    ''' <summary>
    ''' The parameter hides the field of the same name. A value of 0 means "select the first unit",
    ''' and any other value means "reselect the OriginalLinkSequence unit". The food is always taken
    ''' from gridFoodSearch's active row, so a row must be active before this is called.
    ''' </summary>
    Private Sub SearchWeight(ByVal OriginalLinkFood_Code As Integer)
        'Purpose: searches the Nutrient DB for Weight Descriptions for the selected Food_Code 
        ' (in case it changed in the foodSearch dialog); display the corresponding weight description
        ' if the current Food_Code = OriginalLinkFood_Code, else display the first weight
        ' description available
        'Inputs: OriginalLinkFood_Code
        'Retruns: None
        '
        'Clear the current datatable
        dtWeightSearch.Rows.Clear()
        'Fill the datatable with new results
        Dim drWeightSearch As DataRow

        With MainForms.FormMain
            ' FindRows with a single Food_Code needs FormMain.dvWeight to be sorted on Food_Code
            ' alone.
            Dim drWeightRows() As DataRowView = .dvWeight.FindRows(gridFoodSearch.ActiveRow.Cells("Food_Code").Value)
            ' GetUpperBound is -1 when the food has no weight rows. The unit grid then stays
            ' empty.
            If drWeightRows.GetUpperBound(0) <> -1 Then
                For Temp1 = 0 To drWeightRows.GetUpperBound(0)
                    drWeightSearch = dtWeightSearch.NewRow()
                    drWeightSearch("Food_Code") = drWeightRows(Temp1).Item("Food_Code")
                    drWeightSearch("Sequence") = drWeightRows(Temp1).Item("Sequence")
                    drWeightSearch("Selected") = False
                    drWeightSearch("Descript") = drWeightRows(Temp1).Item("Descript")
                    dtWeightSearch.Rows.Add(drWeightSearch)
                Next
            End If
        End With
        'Select the first food description and the first weight description for the original food selection
        ' or the new first record if no original link existed
        If OriginalLinkFood_Code = 0 Then
            ' With no units, the unit fields are reset to 0 and blank, so the link carries a food
            ' but no unit.
            If gridWeightSearch.Rows.VisibleRowCount = 0 Then
                lblLinkDescriptVal.Text = ""
                LinkSequence = 0
                LinkDescript = lblLinkDescriptVal.Text
            Else
                'Select the new first row
                gridWeightSearch.Rows.GetRowAtVisibleIndex(0).Activate()
                gridWeightSearch.ActiveRow.Cells("Selected").Value = True
                gridWeightSearch.ActiveRow.Selected = True
                WeightSearchIndex = gridWeightSearch.ActiveRow.Index
                lblLinkDescriptVal.Text = gridWeightSearch.ActiveRow.Cells("Descript").Text
                LinkSequence = gridWeightSearch.ActiveRow.Cells("Sequence").Value
                LinkDescript = lblLinkDescriptVal.Text
            End If
        Else
            ' Looks up the original food and sequence pair in the sorted view. The index returned
            ' is a position in dvWeightSearch, which is the grid's list, so GetRowWithListIndex
            ' can map it back to a grid row.
            Temp1 = dvWeightSearch.Find(New Object() {OriginalLinkFood_Code, OriginalLinkSequence})
            If Temp1 <> -1 Then
                gridWeightSearch.Rows.GetRowWithListIndex(Temp1).Activate()
                gridWeightSearch.ActiveRow.Cells("Selected").Value = True
                gridWeightSearch.ActiveRow.Selected = True
                WeightSearchIndex = gridWeightSearch.ActiveRow.Index
            End If
        End If
    End Sub
    Private Sub gridWeightSearch_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridWeightSearch.AfterRowActivate
        'Purpose: update the grid and variables with the new selected row info
        'Inputs: sender is itself, e is the argument data passed by the operating system 
        'Retruns: None
        '
        'clear the last Food_Code selected
        Try
            ' As in the food grid, a stale index from an earlier fill throws here, and the error
            ' is ignored.
            gridWeightSearch.Rows(WeightSearchIndex).Cells("Selected").Value = False
        Catch
        End Try
        'find the new Food_Code selected
        gridWeightSearch.ActiveRow.Cells("Selected").Value = True
        WeightSearchIndex = gridWeightSearch.ActiveRow.Index
        'set variable values based on new activation row selected
        lblLinkDescriptVal.Text = gridWeightSearch.ActiveRow.Cells("Descript").Text
        ' The unit label, LinkSequence and LinkDescript are updated together so the three stay in
        ' step.
        LinkSequence = CType(gridWeightSearch.ActiveRow.Cells("Sequence").Value, Integer)
        LinkDescript = lblLinkDescriptVal.Text
    End Sub

    Private Sub PanelLinkSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelLinkSearch.Enter
        'Purpose: initialize the variables if the table opens with no records
        'Inputs: sender is itself, e is the argument data passed by the operating system
        'Retruns: None
        '
        If gridFoodSearch.Rows.VisibleRowCount = 0 Then
            lblLinkFoodVal.Text = ""
            LinkFood_Code = 0
            LinkFood = lblLinkFoodVal.Text
        Else
            lblLinkFoodVal.Text = gridFoodSearch.ActiveRow.Cells("Food").Text
            LinkFood_Code = gridFoodSearch.ActiveRow.Cells("Food_Code").Value
            LinkFood = lblLinkFoodVal.Text
        End If
        ' An empty unit grid gives the link a sequence of 0 with no unit text.
        If gridWeightSearch.Rows.VisibleRowCount = 0 Then
            lblLinkDescriptVal.Text = ""
            LinkSequence = 0
            LinkDescript = lblLinkDescriptVal.Text
        Else
            lblLinkDescriptVal.Text = gridWeightSearch.ActiveRow.Cells("Descript").Text
            LinkSequence = gridWeightSearch.ActiveRow.Cells("Sequence").Value
            LinkDescript = lblLinkDescriptVal.Text
        End If
    End Sub

#End Region

#Region " Browse Tree Routines "

    ''' <summary>
    ''' Must run once, like SearchPanelInit. The tree is loaded first because BrowseFood reads its
    ''' ActiveNode.
    ''' </summary>
    Private Sub BrowsePanelInit()
        'Purpose: initializes the browse panel fields
        'Inputs: None
        'Retruns: None
        '
        'initialize tree
        treeFoodGroupLoad()
        'initialize dataview objects for food
        Dim colFood_Code, colSel, colFood As DataColumn
        colFood_Code = New DataColumn("Food_Code", GetType(System.Int32))
        dtFoodBrowse.Columns.Add(colFood_Code)
        colSel = New DataColumn("Selected", GetType(System.Boolean))
        dtFoodBrowse.Columns.Add(colSel)
        colFood = New DataColumn("Food", GetType(System.String))
        colFood.MaxLength = 177
        dtFoodBrowse.Columns.Add(colFood)
        dvFoodBrowse.Table = dtFoodBrowse
        dvFoodBrowse.Sort = "Food_Code"
        gridFoodBrowse.DataSource = dvFoodBrowse
        'column attributes
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        ' The browse grids have no Score column, so rows appear in the group's lookup order with a
        ' sort indicator on Food.
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food_Code").Hidden = True
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Selected").Header.Caption = " "
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food").Header.Caption = "Nutrient DB Ingredient"
        'column widths
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Selected").Width = 5
        ' A Food width of 475, against 650 in the search grid, leaves room for the food-group tree
        ' docked beside this grid.
        gridFoodBrowse.DisplayLayout.Bands(0).Columns("Food").Width = 475
        gridFoodBrowse.DisplayLayout.AutoFitColumns = True
        'Weight
        Dim colWeight_Food_Code, colWeight_Sequence, colWeightSel, colWeightDescript As DataColumn
        colWeight_Food_Code = New DataColumn("Food_Code", GetType(System.Int32))
        dtWeightBrowse.Columns.Add(colWeight_Food_Code)
        colWeight_Sequence = New DataColumn("Sequence", GetType(System.Int32))
        dtWeightBrowse.Columns.Add(colWeight_Sequence)
        colWeightSel = New DataColumn("Selected", GetType(System.Boolean))
        dtWeightBrowse.Columns.Add(colWeightSel)
        colWeightDescript = New DataColumn("Descript", GetType(System.String))
        colWeightDescript.MaxLength = 77
        dtWeightBrowse.Columns.Add(colWeightDescript)
        dvWeightBrowse.Table = dtWeightBrowse
        ' Uses the same two-part sort as the search unit view.
        dvWeightBrowse.Sort = "Food_Code, Sequence"
        gridWeightBrowse.DataSource = dvWeightBrowse
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Descript").CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Food_Code").Hidden = True
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Sequence").Hidden = True
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Descript").Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Selected").Header.Caption = " "
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Descript").Header.Caption = "Nutrient DB Unit"
        'column widths
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Selected").Width = 5
        gridWeightBrowse.DisplayLayout.Bands(0).Columns("Descript").Width = 475
        gridWeightBrowse.DisplayLayout.AutoFitColumns = True
    End Sub
    Private Sub treeFoodGroupLoad()
        'Purpose: initializes the tree field and establishes the initial active node
        'Inputs: None
        'Retruns: None
        '
        'Clear the current tree nodes
        treeFoodGroup.Nodes.Clear()
        ' Nodes are kept in descending order while they are added. Sort is then set back to None
        ' so later changes are not re-sorted automatically.
        treeFoodGroup.Override.Sort = Infragistics.Win.UltraWinTree.SortType.Descending
        Dim intGroup As Integer
        With MainForms.FormMain
            For intGroup = 0 To .dvFood_Group.Count - 1
                ' The node key carries FdGrp_Code, which BrowseFood uses to look up that group's
                ' foods.
                Dim key As String = .dvFood_Group(intGroup)("FdGrp_Code")
                Dim strText As String = .dvFood_Group(intGroup)("Food_Group")
                Temp1 = treeFoodGroup.Nodes.Add(key, strText)
            Next
        End With
        treeFoodGroup.Override.Sort = Infragistics.Win.UltraWinTree.SortType.None
        ' Assumes the group view has at least one row. Focusing the tree gives it an active node,
        ' which is then selected so BrowseFood has a group to read.
        treeFoodGroup.Nodes(0).Expanded = True
        treeFoodGroup.Focus()
        treeFoodGroup.ActiveNode.Selected = True
    End Sub
    ''' <summary>
    ''' Each newly activated group reloads the food grid, and that in turn reloads the unit grid.
    ''' </summary>
    Private Sub treeFoodGroup_AfterActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles treeFoodGroup.AfterActivate
        'Purpose: update the grid and variables with the new selected row info
        'Inputs: sender is itself, e is the argument data passed by the operating system 
        'Retruns: None
        '
        BrowseFood()
    End Sub
    ''' <summary>
    ''' Lists the foods of the active tree group, activates the first one, and loads its units
    ''' through BrowseWeight. This overwrites the shared Link fields even while the search panel is
    ''' in view.
    ''' </summary>
    Private Sub BrowseFood()
        'Purpose: get the food description and populate the food grid according to the newly selected
        'Food_Group row from the active tree node
        'Inputs: None
        'Retruns: None
        '
        'Clear the current datatable
        dtFoodBrowse.Rows.Clear()
        'Fill the datatable with new results
        Dim drFoodBrowse As DataRow
        With MainForms.FormMain
            ' FindRows with the node key needs FormMain.dvFood to be sorted on the group code.
            Dim drFoodRows() As DataRowView = .dvFood.FindRows(treeFoodGroup.ActiveNode.Key)
            If drFoodRows.GetUpperBound(0) <> -1 Then
                For Temp1 = 0 To drFoodRows.GetUpperBound(0)
                    drFoodBrowse = dtFoodBrowse.NewRow()
                    drFoodBrowse("Food_Code") = drFoodRows(Temp1).Item("Food_Code")
                    drFoodBrowse("Selected") = False
                    drFoodBrowse("Food") = drFoodRows(Temp1).Item("Food")
                    dtFoodBrowse.Rows.Add(drFoodBrowse)
                Next
            End If
            'Select the first weight description for the first food record
            If gridFoodBrowse.Rows.VisibleRowCount = 0 Then
                ' An empty group clears only the unit fields here.
                lblLinkDescriptVal.Text = ""
                LinkSequence = 0
                LinkDescript = lblLinkDescriptVal.Text
            Else
                gridFoodBrowse.Rows.GetRowAtVisibleIndex(0).Activate()
                gridFoodBrowse.ActiveRow.Cells("Selected").Value = True
                gridFoodBrowse.ActiveRow.Selected = True
                FoodBrowseIndex = gridFoodBrowse.ActiveRow.Index
                lblLinkFoodVal.Text = gridFoodBrowse.ActiveRow.Cells("Food").Text
                LinkFood_Code = gridFoodBrowse.ActiveRow.Cells("Food_Code").Value
                LinkFood = lblLinkFoodVal.Text
                ' BrowseWeight reads gridFoodBrowse's active row, so the row has to be activated
                ' before this call.
                BrowseWeight()
            End If
        End With
    End Sub
    Private Sub gridFoodBrowse_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridFoodBrowse.AfterRowActivate
        'Purpose: update the grid and variables with the new selected row info; when a new
        'food description row is activated, the first corresponding weight description is selected
        'Inputs: sender is itself, e is the argument data passed by the operating system 
        'Retruns: None
        '
        'clear the last Food_Code selected
        Try
            ' The previous index may be out of range after a group change refilled the table, and
            ' that error is ignored.
            gridFoodBrowse.Rows(FoodBrowseIndex).Cells("Selected").Value = False
        Catch
        End Try
        'find the new Food_Code selected
        gridFoodBrowse.ActiveRow.Cells("Selected").Value = True
        FoodBrowseIndex = gridFoodBrowse.ActiveRow.Index
        'set variable values based on new activation row selected
        lblLinkFoodVal.Text = gridFoodBrowse.ActiveRow.Cells("Food").Text
        LinkFood_Code = gridFoodBrowse.ActiveRow.Cells("Food_Code").Value
        LinkFood = lblLinkFoodVal.Text
        'select the corresponding weight records and first sequence
        BrowseWeight()
    End Sub
    ''' <summary>
    ''' Always activates the first unit of the active browse food. Unlike SearchWeight, it never
    ''' tries to restore the original unit.
    ''' </summary>
    Private Sub BrowseWeight()
        'Purpose: search the NutraDB w/ Weight table for the corresponding weights, update the dtWeightBrowse
        ' datatable and set the variables for the first matching Food and Sequence numbers
        'Inputs: None
        'Retruns: None
        '
        'Clear the current datatable
        dtWeightBrowse.Rows.Clear()

        'Fill the datatable with new results
        Dim drWeightBrowse As DataRow
        With MainForms.FormMain
            ' Needs FormMain.dvWeight to be sorted on Food_Code, as in SearchWeight.
            Dim drWeightRows() As DataRowView = .dvWeight.FindRows(gridFoodBrowse.ActiveRow.Cells("Food_Code").Value)
            If drWeightRows.GetUpperBound(0) <> -1 Then
                For Temp1 = 0 To drWeightRows.GetUpperBound(0)
                    drWeightBrowse = dtWeightBrowse.NewRow()
                    drWeightBrowse("Food_Code") = drWeightRows(Temp1).Item("Food_Code")
                    drWeightBrowse("Sequence") = drWeightRows(Temp1).Item("Sequence")
                    drWeightBrowse("Selected") = False
                    drWeightBrowse("Descript") = drWeightRows(Temp1).Item("Descript")
                    dtWeightBrowse.Rows.Add(drWeightBrowse)
                Next
            End If
        End With
        'Select the first weight description for this food record
        If gridWeightBrowse.Rows.VisibleRowCount = 0 Then
            lblLinkDescriptVal.Text = ""
            LinkSequence = 0
            LinkDescript = lblLinkDescriptVal.Text
        Else
            gridWeightBrowse.Rows.GetRowAtVisibleIndex(0).Activate()
            gridWeightBrowse.ActiveRow.Cells("Selected").Value = True
            gridWeightBrowse.ActiveRow.Selected = True
            WeightBrowseIndex = gridWeightBrowse.ActiveRow.Index
            lblLinkDescriptVal.Text = gridWeightBrowse.ActiveRow.Cells("Descript").Text
            LinkSequence = gridWeightBrowse.ActiveRow.Cells("Sequence").Value
            LinkDescript = lblLinkDescriptVal.Text
        End If
    End Sub

    Private Sub gridWeightBrowse_AfterRowActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridWeightBrowse.AfterRowActivate
        'Purpose: if a different weight description row is activated for a given food description,
        'update the grid and variables with the new selected row info
        'Inputs: sender is itself, e is the argument data passed by the operating system 
        'Retruns: None
        '
        'clear the last Food_Code selected
        Try
            ' Same stale-index guard as in the other grids.
            gridWeightBrowse.Rows(WeightBrowseIndex).Cells("Selected").Value = False
        Catch
        End Try
        'find the new Food_Code selected
        gridWeightBrowse.ActiveRow.Cells("Selected").Value = True
        WeightBrowseIndex = gridWeightBrowse.ActiveRow.Index
        'set variable values based on new activation row selected
        lblLinkDescriptVal.Text = gridWeightBrowse.ActiveRow.Cells("Descript").Text
        LinkSequence = gridWeightBrowse.ActiveRow.Cells("Sequence").Value
        LinkDescript = lblLinkDescriptVal.Text
    End Sub

    ''' <summary>
    ''' Mirrors PanelLinkSearch_Enter. Whichever panel receives focus last decides which food and
    ''' unit OK will return.
    ''' </summary>
    Private Sub PanelLinkBrowse_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelLinkBrowse.Enter
        'Purpose: initialize the variables if the table opens with no records
        'Inputs: sender is itself, e is the argument data passed by the operating system
        'Retruns: None
        '
        If gridFoodBrowse.Rows.VisibleRowCount = 0 Then
            lblLinkFoodVal.Text = ""
            LinkFood_Code = 0
            LinkFood = lblLinkFoodVal.Text
        Else
            lblLinkFoodVal.Text = gridFoodBrowse.ActiveRow.Cells("Food").Text
            LinkFood_Code = gridFoodBrowse.ActiveRow.Cells("Food_Code").Value
            LinkFood = lblLinkFoodVal.Text
        End If
        If gridWeightBrowse.Rows.VisibleRowCount = 0 Then
            lblLinkDescriptVal.Text = ""
            LinkSequence = 0
            LinkDescript = lblLinkDescriptVal.Text
        Else
            lblLinkDescriptVal.Text = gridWeightBrowse.ActiveRow.Cells("Descript").Text
            LinkSequence = gridWeightBrowse.ActiveRow.Cells("Sequence").Value
            LinkDescript = lblLinkDescriptVal.Text
        End If
    End Sub

#End Region

#Region " UTE Copy Routines "

    ''' <summary>
    ''' Copies only the text into the user's own ingredient name. The link keys are not changed.
    ''' </summary>
    Private Sub btnCopyIngredient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyIngredient.Click
        'Purpose: Copy the Nutrient DB Ingredient to the Your Ingredient field
        'Inputs: sender and e are the system supplied event handler parameters
        'Return Value: None
        '
        UTELinkFood_DescrVal.Text = lblLinkFoodVal.Text
    End Sub

    ''' <summary>
    ''' Copies the database unit text into the user's own unit. LinkSequence stays as it is.
    ''' </summary>
    Private Sub btnCopyUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyUnit.Click
        'Purpose: Copy the Nutrient DB Unit to the Your Unit field
        'Inputs: sender and e are the system supplied event handler parameters
        'Return Value: None
        '
        UTELinkUnitVal.Text = lblLinkDescriptVal.Text
    End Sub

#End Region

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Opens a help topic in the Windows HTML Help viewer. Any error from starting it is
            ' ignored, so a missing viewer or help file simply does nothing.
            System.Diagnostics.Process.Start("hh.exe", "mk:@MSITStore:CyveBex.chm::/how_to/get_nutrition_facts.htm")
        Catch
        End Try
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        'Purpose: call the SearchFood routine to actively select the first food and sequence record
        'Inputs: sender and e are the system supplied event handler parameters
        'Return Value: None
        '
        PanelLinkSearch.Select()
        ' The wait cursor covers the full scan of FormMain.dvFood that SearchFood performs.
        Cursor.Current = Cursors.WaitCursor
        ' Searches again using whatever is now in the ingredient editor, so edits or a copied
        ' database name change the results.
        SearchFood()
    End Sub

    Private Sub btnNoLinkToDB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNoLinkToDB.Click
        'Purpose: update all variables with the original Food, Weight and Description values
        'Inputs: sender and e are the system supplied event handler parameters
        'Return Value: None
        '
        If ValidateGeneralData() Then
            ' Keeps the user's own names but zeroes the keys and blanks the database texts. The
            ' caller therefore sees DialogResult.OK with Food_Code 0 and must treat that as an
            ' unlinked ingredient.
            LinkFood_Descr = UTELinkFood_DescrVal.Text
            LinkUnit = UTELinkUnitVal.Text
            ' reset the Food_Code/Weight/Sequence values to reflect no link to the NutraDB
            LinkFood_Code = 0
            LinkFood = ""
            LinkSequence = 0
            LinkDescript = ""
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'Purpose: update all variables with the selected Food, Weight and Description values
        'Inputs: sender and e are the system supplied event handler parameters
        'Return Value: None
        '
        If ValidateGeneralData() Then
            ' Only the two user texts are copied here. The link keys and database texts already
            ' hold what the last activated grid rows wrote.
            LinkFood_Descr = UTELinkFood_DescrVal.Text
            LinkUnit = UTELinkUnitVal.Text
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the ingredient name is required. A blank unit is accepted. When it fails, focus goes
    ''' back to the name editor and the dialog stays open.
    ''' </summary>
    Private Function ValidateGeneralData()
        'Purpose: validates the user entered data
        'Inputs: None
        'Return Value: True if the entered data is valid; else False
        '
        If UTELinkFood_DescrVal.Text.Trim = "" Then
            UTELinkFood_DescrVal.Focus()
            MessageBox.Show("Please type a name for Your Ingredient", Me.Text, _
                 MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Return True
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' On Cancel, the Link fields may already hold values written by grid activations, so the
        ' caller should ignore them unless the result is OK.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
