Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win.Utilities

''' <summary>
''' Represents a group-by row within the <see cref="UltraGridBand"/>.
''' </summary>
Public NotInheritable Class UltraGridGroupByRow
	Inherits UltraGridRow

	''' <summary>
	''' The column whose distinct values this group-by row represents.
	''' </summary>
	Private groupByColumn As UltraGridColumn = Nothing
	''' <summary>
	''' The value shared by every row in the group. Nothing marks the group of rows whose value
	''' in the column is empty, as IsDataMatching treats it.
	''' </summary>
	Private groupByValue As Object = Nothing
	''' <summary>
	''' Explicit caption set through Description. Nothing or an empty string means the band's
	''' description mask is used instead.
	''' </summary>
	Private m_description As String = Nothing

	' Height set on the group-by row.
	'
	Private groupByRowsHeight As Integer = 0

	Friend Sub New(ByVal band As UltraGridBand, ByVal parentCollection As RowsCollection, ByVal groupByColumn As UltraGridColumn, ByVal commonValue As Object)
		MyBase.New(band, -1, parentCollection)

		' The column and value are fixed at construction; only the value can change later,
		' through SetCommonValue.
		Me.groupByColumn = groupByColumn
		Me.groupByValue = commonValue
	End Sub

	''' <summary>
	''' No change notification is raised. A mask-based Description picks up the new value the
	''' next time it is read.
	''' </summary>
	Friend Sub SetCommonValue(ByVal newValue As Object)
		Me.groupByValue = newValue
	End Sub

	' Group-by rows hold their rows in a single child band of the row's band.
	'
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
	Public Overrides ReadOnly Property ChildBands() As ChildBandsCollection
		Get
			' Created on first access with exactly one child band built on this row's own
			' band. Rows always reads ChildBands(0), so that single band holds the group's
			' rows or nested groups.
			If Nothing Is Me.childBandsCollection Then
				Me.childBandsCollection = New ChildBandsCollection(Me)
				Me.childBandsCollection.AddBand(New UltraGridChildBand(Me.childBandsCollection, Me.Band))
			End If

			Return Me.childBandsCollection
		End Get
	End Property

#Region "Private/Internal Properties"

	''' <summary>
	''' Counts the group-by ancestors. A top-level group is 0, and a group nested inside it is
	''' 1.
	''' </summary>
	Friend ReadOnly Property GroupByRowLevel() As Integer
		Get
			If Nothing Is Me.ParentRow OrElse Not TypeOf Me.ParentRow Is UltraGridGroupByRow Then
				Return 0
			Else
				Return 1 + CType(Me.ParentRow, UltraGridGroupByRow).GroupByRowLevel
			End If
		End Get
	End Property

#End Region ' Private/Internal Properties

#Region "Overriden Read-Only Properties"

	''' <summary>
	''' The row is invalid once its column stops being a group-by column or the view style no
	''' longer supports group-by rows. Any exception raised while checking also yields False
	''' instead of propagating.
	''' </summary>
	Public Overrides ReadOnly Property IsStillValid() As Boolean
		Get
               Try
                   If Not Me.Column.IsGroupByColumn OrElse Not Me.Layout.ViewStyleImpl.SupportsGroupByRows Then
                       Return False
                   End If

                   Return MyBase.IsStillValid
               Catch
               End Try

               Return False
		End Get
	End Property

	Public Overrides ReadOnly Property IsCard() As Boolean
		Get
			Return False
		End Get
	End Property

	' A group-by row has an expansion indicator when it has rows.
	'
	Public Overrides ReadOnly Property HasExpansionIndicator() As Boolean
		Get
			' Also used by IsExpandable: a group with no rows shows no indicator and cannot
			' expand.
			Return Me.Rows.Count > 0
		End Get
	End Property

#End Region ' Overriden Read-Only Properties

#Region "Methods"

#Region "Internal Methods"

	''' <summary>
	''' The flag marks the event as in progress. The current rowInitialized value is handed to
	''' the event arguments before it becomes True.
	''' </summary>
	Friend Overrides Sub RaiseInitializeGroupByRow()
		' Set the flag so we don't try to fire initialize event again
		'
		Me.firingInitializeRowEvent = True

		Try

               ' When the host is not an UltraGrid, no event is raised, but the row is still
               ' marked initialized.
               Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)

               If Not grid Is Nothing Then
                   grid.RaiseInitializeGroupByRow(New InitializeGroupByRowEventArgs(Me, Me.rowInitialized))
               End If

		Catch
			' Error initializing row.
			'
			Me.rowInitialized = True
			Me.firingInitializeRowEvent = False

			Throw
		End Try

		Me.rowInitialized = True
		Me.firingInitializeRowEvent = False
	End Sub

	''' <summary>
	''' Walks up through group-by parents and stops at the first ancestor whose parent is absent
	''' or is not a group-by row.
	''' </summary>
	Friend Function GetRootGroupByRow() As UltraGridGroupByRow
		If Not Nothing Is Me.ParentRow AndAlso TypeOf Me.ParentRow Is UltraGridGroupByRow Then
			Return CType(Me.ParentRow, UltraGridGroupByRow).GetRootGroupByRow()
		End If

		Return Me

	End Function

#End Region ' Internal Methods

#Region "Public Properties"

	Public ReadOnly Property Value() As Object
		Get
			Return Me.groupByValue
		End Get
	End Property

#End Region ' Public Properties

#Region "Private Methods"

	''' <summary>
	''' Splits on every separator and keeps empty pieces. "a,,b" gives "a", "", "b"; "a," gives
	''' "a", ""; an empty string gives no pieces at all.
	''' </summary>
	Private Function SplitString(ByVal str As String, ByVal ch As Char) As String()
		Dim arr As New ArrayList(4)

		Dim index As Integer = -1

		Dim i As Integer = 0
		Do While i < str.Length
			If ch = str.Chars(i) Then
				' Grab the string from the index till i
				arr.Add(str.Substring(index + 1, i - index - 1))

				index = i
			End If
			i += 1
		Loop

		If str.Length > 0 Then
			' Grab the string from the index till i
			arr.Add(str.Substring(index + 1, i - index - 1))
		End If

		Return CType(arr.ToArray(GetType(String)), String())
	End Function

	''' <summary>
	''' Returns Nothing for anything that is not a recognised macro, so GetDescriptionText
	''' copies such text literally. The plain macros match case-insensitively.
	''' </summary>
	Private Function GetTextForMacro(ByVal macro As String) As String
		If String.Compare(macro, "[caption]", True) = 0 Then
			Return Me.Column.Header.Caption
		ElseIf String.Compare(macro, "[value]", True) = 0 Then

			Return Me.GetDisplayValue()
		ElseIf String.Compare(macro, "[count]", True) = 0 Then
			' The count is converted by string concatenation.
			Return CStr("" & Me.Rows.Count)
		ElseIf macro.StartsWith("[count") AndAlso macro.EndsWith("]") Then
			' A macro of the form "[count,noRowsText,oneRowText,manyRowsText]" selects
			' its text by the number of rows in the group.
			'
			Dim SQuare As String = "[count,"
			' For "[count,No items,1 item,Many items]" the brackets are stripped and the rest
			' split on commas into four parts. A group of 1 row returns "1 item". A comma
			' inside any text changes the part count, so Nothing is returned and the macro
			' text is kept as written.
			Dim localStr As String = macro.ToLower()

			If localStr.StartsWith(SQuare) Then
				Dim sp As String() = Me.SplitString(macro.Substring(1, macro.Length - 2), ","c)

				If sp.Length <> 4 Then
					Return Nothing
				End If

				If Me.Rows.Count = 0 Then
					Return sp(1)
				ElseIf Me.Rows.Count = 1 Then
					Return sp(2)
				Else
					Return sp(3)
				End If
			End If
		End If

		Return Nothing
	End Function

	''' <summary>
	''' Copies the pattern, replacing each recognised bracketed macro with its text. With mask
	''' "[caption]: [value] ([count])", caption "City", value "Paris" and 3 rows, the result is
	''' "City: Paris (3)". For an unrecognised macro only its "[" is copied, and scanning
	''' continues on the next character.
	''' </summary>
	Private Function GetDescriptionText(ByVal pattern As String) As String
		Dim retStr As New System.Text.StringBuilder()

		Dim patChars As String = pattern
		Dim i As Integer

		For i = 0 To patChars.Length - 1
			Dim replString As String = Nothing
			Dim macroEnd As Integer = -1

			If ("["c = patChars.Chars(i)) Then
				' Only the nearest closing bracket ends a macro, so macros cannot nest.
				macroEnd = patChars.IndexOf("]", i + 1)

				If macroEnd >= 0 Then
					Dim macroString As String = patChars.Substring(i, 1 + macroEnd - i)

					' If we have a macro then retrieve the replace string for that macro.
					replString = Me.GetTextForMacro(macroString)
				End If
			End If

			If Not replString Is Nothing Then
				' If we have the replace string for a macro then add that to the string and adjust
				' the current position.
				retStr.Append(replString)
				' Setting i to the closing bracket lets the loop's increment resume just after
				' the macro.
				i = macroEnd
			Else
				' Just add the characters from the pattern.
				retStr.Append(patChars.Chars(i))
			End If
		Next i


		' Don't allow new lines in the description since we size it based on the font size. 
		'
		retStr.Replace(ControlChars.CrLf, " ")
		retStr.Replace(ControlChars.Lf, " "c)
		retStr.Replace(ControlChars.Cr, " "c)

		Return retStr.ToString()
	End Function

	''' <summary>
	''' Value-list or dropdown columns show the list's display text for the value. Otherwise, or
	''' when no list text is found, the value's ToString is used, with Nothing giving an empty
	''' string. The column's Case setting is applied last.
	''' </summary>
	Friend Function GetDisplayValue() As String
		Dim val As Object = Me.Value

           ' Only if the column has value list then get the display text.
           '
           Dim retText As String = Nothing
           Dim styl As Infragistics.Win.UltraWinGrid.ColumnStyle = Me.Column.StyleResolved
           If Not Me.Column.ValueList Is Nothing OrElse _
             Infragistics.Win.UltraWinGrid.ColumnStyle.DropDown = styl OrElse _
             Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList = styl OrElse _
             Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate = styl Then

               retText = Me.Column.GetValueListText(groupByValueListIndex, val)
           End If

           If retText Is Nothing Then
               retText = If(val Is Nothing, String.Empty, val.ToString())
           End If

           If Infragistics.Win.UltraWinGrid.Case.Upper = Me.Column.Case Then
               retText = retText.ToUpper()
           ElseIf Infragistics.Win.UltraWinGrid.Case.Lower = Me.Column.Case Then
               retText = retText.ToLower()
           End If


           Return retText
	End Function

       Private groupByValueListIndex As Integer = -1

	''' <summary>
	''' The explicit description wins when it is non-empty; otherwise the text is rebuilt from
	''' the band's resolved mask on every read.
	''' </summary>
	Public Overrides Property Description() As String
		Get
			' use the m_description first if it has been set
			'
			If Not Me.m_description Is Nothing AndAlso Me.m_description.Length > 0 Then
				Return Me.m_description
			Else
				Return Me.GetDescriptionText(Me.Band.GroupByRowDescriptionMaskResolved)
			End If
		End Get

		Set(ByVal Value As String)
			' Notifies only on an actual change. Setting Nothing or an empty string returns
			' the row to the mask-based text.
			If Not String.Equals(Me.m_description, Value) Then
				Me.m_description = Value
				Me.NotifyPropChange(PropertyIds.Description)
			End If
		End Set
	End Property

	''' <summary>
	''' Appends each summary marked DisplayInGroupBy that has non-empty text, prefixed by its
	''' source column's caption and separated by ", ". For example, "City: Paris" with summaries
	''' "Sum = 100" on column Amount and "Count = 3" without a source column gives "City: Paris
	''' Amount Sum = 100, Count = 3".
	''' </summary>
	Friend ReadOnly Property DescriptionWithSummaries() As String
		Get
			Dim desc As String = Me.Description
			If Not Me.Rows.HasSummaryValues Then Return desc

			Dim tmp As System.Text.StringBuilder = Nothing
			Dim summaryValues As SummaryValuesCollection = Me.Rows.SummaryValues
			Dim i As Integer
			For i = 0 To summaryValues.Count - 1
				Dim sv As SummaryValue = summaryValues(i)
				If sv.SummarySettings.DisplayInGroupBy Then
					Dim svText As String = sv.SummaryText
                       If svText IsNot Nothing AndAlso svText.Length > 0 Then
                           ' Only create a tmp string builder if the text is not empty that we are
                           ' putting in there.
                           '
                           If tmp Is Nothing Then
                               ' The builder is created only once a non-empty summary appears, so
                               ' rows whose summaries are all empty return desc unchanged.
                               tmp = New System.Text.StringBuilder(5 + desc.Length + svText.Length)
                           End If
						If tmp.Length > 0 Then
							tmp.Append(", ")
						End If

						Dim sumColCaption As String = Nothing

						If Not sv.SummarySettings.SourceColumn Is Nothing Then
							sumColCaption = sv.SummarySettings.SourceColumn.Header.Caption
						End If

						If Not sumColCaption Is Nothing Then
							tmp.Append(sumColCaption)
							tmp.Append(" ")
						End If
						tmp.Append(svText)
					End If
				End If
			Next i

               If tmp IsNot Nothing AndAlso tmp.Length > 0 Then
                   If desc IsNot Nothing AndAlso desc.Length > 0 Then
					' The description goes in front, followed by one space before the first
					' summary. An empty description leaves the summaries alone.
					tmp.Insert(0, desc)
					tmp.Insert(desc.Length, " ")
				End If

				' Don't allow new lines in the description since we size it based on the font size. 
				'
				tmp.Replace(ControlChars.CrLf, " ")
				tmp.Replace(ControlChars.Lf, " "c)
				tmp.Replace(ControlChars.Cr, " "c)

				Return tmp.ToString()
			End If

			Return desc
		End Get
	End Property

	''' <summary>
	''' Mirrors HasExpansionIndicator: only groups with rows can expand.
	''' </summary>
	Public Overrides ReadOnly Property IsExpandable() As Boolean
		Get
			Return Me.Rows.Count > 0
		End Get
	End Property

	''' <summary>
	''' Follows the first child down through nested groups until a data row is found. Returns
	''' Nothing when any group on that path is empty.
	''' </summary>
	Private Function GetFirstNonGroupByRow() As UltraGridRow
		If Rows.Count <= 0 Then
			Return Nothing
		End If

		Dim row As UltraGridRow = Rows(0)

		If TypeOf row Is UltraGridGroupByRow Then
			Return CType(row, UltraGridGroupByRow).GetFirstNonGroupByRow()
		End If

		Return row
	End Function

	''' <summary>
	''' Checks are tried in order: a column GroupByEvaluator decides outright, then the column's
	''' SortComparer against the group's first data row, then a direct value comparison. The
	''' direct comparison is also used when the comparer exists but the group has no data row
	''' yet.
	''' </summary>
	Private Function IsDataMatching(ByVal row As UltraGridRow) As Boolean
		Dim groupByColumn As UltraGridColumn = Me.Column
		Dim evaluator As IGroupByEvaluator = groupByColumn.GroupByEvaluator
		If Not evaluator Is Nothing Then
			Return evaluator.DoesGroupContainRow(Me, row)
		End If

		' If the column's sort comparer returns 0 then the values are matching.
		'
		Dim comparer As System.Collections.IComparer = groupByColumn.SortComparer
		If Not comparer Is Nothing Then
			' Get the first row of the group.
			'
			Dim firstRow As UltraGridRow = Me.GetFirstNonGroupByRow()
			If Not firstRow Is Nothing Then
				Return comparer.Compare(firstRow.Cells(groupByColumn), row.Cells(groupByColumn)) = 0
			End If
		End If

		' If commonValue is null then that's the group containing all the empty rows.
		'
		Dim commonValue As Object = Me.Value
		Dim dataValue As Object = row.GetCellValue(groupByColumn)
		' Nothing only matches Nothing, and a non-empty group value never matches an empty
		' cell.
		If commonValue Is Nothing Then
			Return dataValue Is Nothing
		ElseIf dataValue Is Nothing Then
			Return False
		End If

		Return RowsCollection.CompareValues(commonValue, dataValue) = 0
	End Function

	''' <summary>
	''' A row belongs when its data matches this group. When nested groups are considered, it
	''' must also belong to every group-by ancestor, checked recursively through ContainsRow.
	''' </summary>
	Friend Function ContainsRowInHierarchy(ByVal row As UltraGridRow, ByVal includeNestedGroupsInConsideration As Boolean) As Boolean
		If Not Me.IsDataMatching(row) Then
			Return False
		End If

		' If that parameter is false then don't even bother checking the parent row
		' in case this group by row is a nested group.
		'
		If includeNestedGroupsInConsideration Then

			' A nested group also requires the row to belong to the parent groups.
			'
			Dim parentGroup As UltraGridGroupByRow = TryCast(Me.ParentRow, UltraGridGroupByRow)
			If Not parentGroup Is Nothing Then
				Return parentGroup.ContainsRow(row)
			End If

		End If

		Return True

	End Function

	Friend Function ContainsRow(ByVal row As UltraGridRow) As Boolean
		Return Me.ContainsRowInHierarchy(row, True)
	End Function

#End Region ' Private Methods

#Region "Public Methods"

	''' <summary>
	''' Group-by rows keep their position when sort changes, so this does nothing.
	''' </summary>
	Public Overrides Sub RefreshSortPosition()
		' Do Nothing
	End Sub

#End Region ' Public Methods

#End Region ' Methods

#Region "Public ReadOnly Properties"

	Public ReadOnly Property Column() As UltraGridColumn
		Get
			Return Me.groupByColumn
		End Get
	End Property

#End Region ' Public ReadOnly Properties

#Region "Overriden ReadOnly Properties"

	''' <summary>
	''' Group-by rows have no cells; this always returns Nothing.
	''' </summary>
	<Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
	Public Overrides ReadOnly Property Cells() As CellsCollection
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' The group's rows are the rows of the single child band created by ChildBands.
	''' </summary>
	Public ReadOnly Property Rows() As Infragistics.Win.UltraWinGrid.RowsCollection
		Get
			Return Me.ChildBands(0).Rows
		End Get
	End Property

#End Region ' Overriden ReadOnly Properties

	' Overrode ResolveAppearance so we can apply default colors for a groupby row

#Region "Overrides Of ColorScheme/default appearance/etc"


	''' <summary>
	''' Builds the appearance from the highest-priority level down. Each merge fills only
	''' properties that are still unresolved, so earlier levels win. The order is: the
	''' selected-row appearance (skipped for the base appearance), the row's own appearance, the
	''' band's group-by appearance, the layout's group-by appearance, default colours, and
	''' finally the band's row appearance.
	''' </summary>
	Private Sub ResolveAppearanceHelper(ByRef appData As AppearanceData, _
		ByVal requestedProps As AppearancePropFlags, ByVal isSelectedRowAppearance_UseInternally As Boolean)

		Dim context As New AppearanceRequest(GetType(UltraGridGroupByRow), requestedProps)

		Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

		' If row is selected resolve the selected appearance first.
		'
		If Not isSelectedRowAppearance_UseInternally Then
			' A row counts as selected through its own flag or through membership in the
			' grid's selected rows.
			If Me.Selected OrElse (Not grid Is Nothing AndAlso grid.Selected.Rows.Contains(Me)) Then
				context.ResolveSelectedRowAppearance = True

				' Quickly resolve the appearance from the levels that apply
				' to the selected row.
				'
				Me.Band.ResolveRowAppearance(appData, context)

				' If the selected appearance's properties have fully resolved, return the
				' AppearanceData.
				'
				If context.UnresolvedProps = 0 Then
					' When the selected appearance resolves everything, the lower levels are
					' skipped entirely.
					Return
				End If

				' Turn off the flag back to the default. 
				context.ResolveSelectedRowAppearance = False
			End If
		End If

		' Now resolve the appearance from the row's level
		'
		If HasAppearance Then
			AppearanceData.MergeAppearance(appData, CType(Me.Appearance, AppearanceBase).Data, context.UnresolvedProps)

			If 0 = context.UnresolvedProps Then
				Return
			End If
		End If


		' Now resolve the appearance from the group-by row's level
		'
		If Me.Band.Override.HasGroupByRowAppearance Then
			AppearanceData.MergeAppearance(appData, _
				Me.Band.Override.GroupByRowAppearance.Data, _
				context.UnresolvedProps)
		End If

		' Now resolve the appearance from the layout's level
		'
		If Me.Layout.Override.HasGroupByRowAppearance Then
			AppearanceData.MergeAppearance(appData, _
				Me.Layout.Override.GroupByRowAppearance.Data, _
				context.UnresolvedProps)
		End If

		' Fills remaining colour properties from defaults based on the grid's back colour and
		' system colours, before the band's row appearance is consulted.
		Me.Band.Layout.AdjustColors(appData, context, _
			CType(Me.Layout.Grid, Control).BackColor, _
			SystemColors.ControlLightLight, _
			SystemColors.WindowText, _
			False)

		Me.Band.ResolveRowAppearance(appData, context)

	End Sub

	''' <summary>
	''' Skips the selected-row appearance, so elements using it, such as the connector, keep
	''' their normal colours while the row is selected.
	''' </summary>
	Friend Sub ResolveBaseAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
		Me.ResolveAppearanceHelper(appData, requestedProps, True)
	End Sub

	' Overrode ResolveAppearance so we can apply default colors for a groupby row
	'
	Public Overrides Sub ResolveAppearance(ByRef appData As AppearanceData, _
		ByVal requestedProps As AppearancePropFlags)
		Me.ResolveAppearanceHelper(appData, requestedProps, False)
	End Sub

	Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
		Get
			Return CType(Me.Band, UltraGridBandBase).SelectionStrategyGroupByRow
		End Get
	End Property

#End Region 'Overrides of ColorScheme/default appearance/etc

	''' <summary>
	''' Only ancestors are pushed; the group-by row itself is never added to the path.
	''' </summary>
	Friend Overrides Sub PushRowPath(ByVal pathStack As Stack)
		If Not Me.ParentRow Is Nothing Then
			Me.ParentRow.PushRowPath(pathStack)
		End If
	End Sub

#Region "Overrides"

	''' <summary>
	''' Group-by rows never get spacing before or after them, so TotalHeight equals
	''' MinRowHeight.
	''' </summary>
	Public Overrides ReadOnly Property RowSpacingBeforeResolved() As Integer
		Get
			Return 0
		End Get
	End Property

	Public Overrides ReadOnly Property RowSpacingAfterResolved() As Integer
		Get
			Return 0
		End Get
	End Property

	Public Overrides ReadOnly Property AutoPreviewHeight() As Integer
		Get
			Return 0
		End Get
	End Property

	''' <summary>
	''' The setter stores a requested height that MinRowHeight treats as a lower bound, while
	''' the getter still returns the base height. Notification happens only when the stored
	''' value changes.
	''' </summary>
	Public Overrides Property Height() As Integer
		Get
			Return MyBase.Height
		End Get
		Set(ByVal Value As Integer)
			If Value <> Me.groupByRowsHeight Then
				Me.groupByRowsHeight = Value
				Me.NotifyPropChange(PropertyIds.Height)
			End If
		End Set
	End Property

	Friend Overrides Function InternalHeight() As Integer
		Return 0
	End Function

	''' <summary>
	''' Zero removes the lower bound, leaving the height computed from font, borders and
	''' padding.
	''' </summary>
	Public Sub ResetHeight()
		Me.Height = 0
	End Sub

	''' <summary>
	''' Height is two borders, plus two paddings, plus the text height, never below 11, and at
	''' least any height that was set. Text height scales the grid font's height by the
	''' appearance font size. For example, 13 pixels at 8.25pt with a 12pt font gives
	''' Fix(13*12/8.25)=18. With border 2 and padding 2 this makes 4+4+18=26.
	''' </summary>
	Friend Overrides ReadOnly Property MinRowHeight() As Integer
		Get
			Dim borderThickness As Integer = Me.Band.Layout.GetBorderThickness(Me.Band.GroupByRowBorderStyleResolved)
			Dim origAppearanceData As New AppearanceData()
			Me.ResolveAppearance(origAppearanceData, CType(65011720L, AppearancePropFlags))
			' The text height is normally based on the font of the grid
			Dim textHeight As Integer = CType(Me.Band.Layout.Grid, Control).Font.Height
			If origAppearanceData.HasFontData AndAlso origAppearanceData.FontData.SizeInPoints > 0 Then
				textHeight = CInt(Fix((textHeight * origAppearanceData.FontData.SizeInPoints) / CType(Me.Band.Layout.Grid, Control).Font.SizeInPoints))
			End If
			' The text height is raised to the band's font line spacing when that is larger.
			textHeight = Math.Max(textHeight, Me.Band.GetFontLineSpacing())
			Return Math.Max(groupByRowsHeight, Math.Max(11, 2 * _
				borderThickness + 2 * Me.Band.GroupByRowPaddingResolved + textHeight))

		End Get
	End Property

	Friend Overrides ReadOnly Property BaseHeight() As Integer
		Get
			Return Me.MinRowHeight
		End Get
	End Property

	Friend ReadOnly Property BorderStyleResolved() As UIElementBorderStyle
		Get
			Return UIElementBorderStyle.Raised
		End Get
	End Property

	Friend Overrides ReadOnly Property TotalHeight() As Integer
		Get
			Return Me.RowSpacingBeforeResolved + Me.MinRowHeight + Me.RowSpacingAfterResolved
		End Get
	End Property

	' Overrode Update since these rows don't have cells
	'
	Public Overrides Function Update() As Boolean
		' Always return true
		Return True
	End Function

	''' <summary>
	''' Both scroll regions are required. The element is the GroupByRowUIElement under the
	''' layout's row-connectors element whose contexts match this row and both regions. Nothing
	''' is returned when there is no connectors element.
	''' </summary>
	Public Overrides Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement
		If Nothing Is rsr Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_146"))
		End If

		If Nothing Is csr Then
			Throw New ArgumentNullException(SR.GetString("LE_ArgumentNullException_41"))
		End If

		Dim element As UIElement = Me.Band.Layout.GetRowConnectorsElement(verifyElements)

		If Not element Is Nothing Then
			element = element.GetDescendant(GetType(GroupByRowUIElement), New Object() {Me, rsr, csr})
		End If

		Return element
	End Function

#End Region ' Overrides

	Friend Sub ActivateRow()
		Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

		If Not grid Is Nothing Then
			' The row is selected before it becomes the active row.
			grid.ChangeItemSelection(Me, True, True)
			grid.ActiveRow = Me
		End If
	End Sub

	Friend Overrides Sub ResetLayoutCache()
		' Do nothing.
	End Sub

	''' <summary>
	''' Searches recursively. A nested group counts through its own children only; its own
	''' Hidden flag is not checked. A group whose descendants are all hidden data rows, or which
	''' has no rows, returns False.
	''' </summary>
	Friend Function HasVisibleChildRow() As Boolean
		If Me.Rows Is Nothing OrElse Me.Rows.Count <= 0 Then
			Return False
		End If

		Dim i As Integer
		For i = 0 To Me.Rows.Count - 1
			Dim row As UltraGridRow = Me.Rows(i)
			If TypeOf row Is UltraGridGroupByRow Then
				Dim childGroupByRow As UltraGridGroupByRow = CType(row, UltraGridGroupByRow)
				If childGroupByRow.HasVisibleChildRow() Then
					Return True
				End If
			ElseIf Not row.Hidden Then
				Return True
			End If
		Next i

		Return False
	End Function

	''' <summary>
	''' The getter adds automatic hiding on top of the stored flag, but the setter only changes
	''' the stored flag. After setting False, Hidden can still read True when the band hides
	''' groups with no visible children.
	''' </summary>
	Public Overrides Property Hidden() As Boolean
		Get
			If MyBase.Hidden Then
				Return True
			End If

			If Me.Band.HideGroupByRowsWithNoVisibleChildren AndAlso Not Me.HasVisibleChildRow() Then
				Return True
			End If

			Return False
		End Get
		Set(ByVal Value As Boolean)
			MyBase.Hidden = Value
		End Set
	End Property

	''' <summary>
	''' Applies the same automatic hiding rule on top of the base resolved state.
	''' </summary>
	Public Overrides ReadOnly Property HiddenResolved() As Boolean
		Get
			If MyBase.HiddenResolved Then
				Return True
			End If

			If Me.Band.HideGroupByRowsWithNoVisibleChildren AndAlso Not Me.HasVisibleChildRow() Then
				Return True
			End If

			Return False
		End Get
	End Property

   End Class ' UltraGridGroupByRow
