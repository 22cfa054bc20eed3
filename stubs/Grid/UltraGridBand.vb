' Stands in for the grid's band (UltraGridBand): its columns bound to a list's properties, its
' headers in visible order, sorting, and the settings it resolves from its own and the layout's override.
Imports System.ComponentModel
Imports System.Drawing

Public MustInherit Class UltraGridBandBase
    Inherits KeyedSubObjectBase

    Private _cellStrategy As SelectionStrategyBase
    Private _rowStrategy As SelectionStrategyBase
    Private _colStrategy As SelectionStrategyBase

    Protected Sub New()
    End Sub

    Protected Sub New(ByVal key As String)
        MyBase.New(key)
    End Sub

    Friend ReadOnly Property SelectionStrategyCell() As SelectionStrategyBase
        Get
            If Me._cellStrategy Is Nothing Then Me._cellStrategy = New SelectionStrategyBase(CType(Me, UltraGridBand), SelectChangeCategory.Cell)
            Return Me._cellStrategy
        End Get
    End Property

    Friend ReadOnly Property SelectionStrategyRow() As SelectionStrategyBase
        Get
            If Me._rowStrategy Is Nothing Then Me._rowStrategy = New SelectionStrategyBase(CType(Me, UltraGridBand), SelectChangeCategory.Row)
            Return Me._rowStrategy
        End Get
    End Property

    Friend ReadOnly Property SelectionStrategyGroupByRow() As SelectionStrategyBase
        Get
            Return Me.SelectionStrategyRow
        End Get
    End Property

    Friend ReadOnly Property SelectionStrategyColumn() As SelectionStrategyBase
        Get
            If Me._colStrategy Is Nothing Then Me._colStrategy = New SelectionStrategyBase(CType(Me, UltraGridBand), SelectChangeCategory.Column)
            Return Me._colStrategy
        End Get
    End Property
End Class

Public Class UltraGridBand
    Inherits UltraGridBandBase

    Friend Const IndentationRowConnector As Integer = 16
    Friend Const ExpansionIndicatorSize As Integer = 9
    Private Const RowSelectorWidth As Integer = 15

    Private _layout As UltraGridLayout
    Private _parentBand As UltraGridBand
    Private _parentColumn As UltraGridColumn
    Private _parentIndex As Integer = -1
    Private _columns As ColumnsCollection
    Private _columnsVersion As Integer
    Private _header As BandHeader
    Private _orderedHeaders As HeadersCollection
    Private _sortedColumns As SortedColumnsCollection
    Private _groups As GroupsCollection
    Private _override As UltraGridOverride
    Private _cardSettings As UltraGridCardSettings
    Private _list As IList
    Private _hidden As Boolean
    Private _cardView As Boolean
    Private _headerVisible As Boolean
    Private _colHeadersVisible As Boolean = True
    Private _addButtonCaption As String
    Private _addButtonToolTipText As String
    Private _scrollTipField As String
    Private _prevVisibleBand As UltraGridBand

    Public Sub New(ByVal key As String, ByVal parentIndex As Integer)
        MyBase.New(key)
        Me._parentIndex = parentIndex
    End Sub

    Friend Sub New(ByVal layout As UltraGridLayout, ByVal parentBand As UltraGridBand, ByVal parentColumn As UltraGridColumn)
        Me._layout = layout
        Me._parentBand = parentBand
        Me._parentColumn = parentColumn
        If parentBand IsNot Nothing Then Me._parentIndex = parentBand.Index
    End Sub

#Region "Structure"
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me._layout
        End Get
    End Property

    Public ReadOnly Property Index() As Integer
        Get
            If Me._layout Is Nothing Then Return -1
            Return Me._layout.Bands.IndexOf(Me)
        End Get
    End Property

    Public ReadOnly Property ParentBand() As UltraGridBand
        Get
            Return Me._parentBand
        End Get
    End Property

    Public ReadOnly Property ParentColumn() As UltraGridColumn
        Get
            Return Me._parentColumn
        End Get
    End Property

    Friend ReadOnly Property ParentIndex() As Integer
        Get
            Return Me._parentIndex
        End Get
    End Property

    Friend Sub InitParentBand(ByVal band As UltraGridBand)
        Me._parentBand = band
    End Sub

    Public ReadOnly Property HierarchicalLevel() As Integer
        Get
            Return If(Me._parentBand Is Nothing, 0, Me._parentBand.HierarchicalLevel + 1)
        End Get
    End Property

    ' Attaches a band added through BandsSerializer to the layout.
    Friend Sub InitOverride(ByVal layout As UltraGridLayout, ByVal loadingFromDesignTime As Boolean)
        Me._layout = layout
        If Me._parentIndex >= 0 AndAlso Me._parentIndex < layout.Bands.Count AndAlso layout.Bands(Me._parentIndex) IsNot Me Then Me._parentBand = layout.Bands(Me._parentIndex)
        If Me._header IsNot Nothing Then Me._header.ReplaceBand(Me)
    End Sub

    Friend Sub SetPrevVisibleBand(ByVal band As UltraGridBand)
        Me._prevVisibleBand = band
    End Sub

    Friend Function IsLastBandInGroup() As Boolean
        If Me._layout Is Nothing Then Return True
        For i As Integer = Me.Index + 1 To Me._layout.Bands.Count - 1
            If Me._layout.Bands(i).ParentBand Is Me._parentBand Then Return False
        Next
        Return True
    End Function

    Friend Sub DetachChildren()
        For Each column As UltraGridColumn In Me.Columns
            column.DetachEditor()
        Next
    End Sub

    Friend Function CanCopyFrom(ByVal band As UltraGridBand) As Boolean
        Return String.Compare(Me.Key, band.Key, StringComparison.OrdinalIgnoreCase) = 0
    End Function

    ' Copies the band's settings and its columns' settings from another band with the same key.
    Friend Sub CopyFromHelper(ByVal source As UltraGridBand, ByVal categories As PropertyCategories)
        Me._hidden = source._hidden
        Me._cardView = source._cardView
        Me._headerVisible = source._headerVisible
        Me._colHeadersVisible = source._colHeadersVisible
        Me._addButtonCaption = source._addButtonCaption
        Me._scrollTipField = source._scrollTipField
        If source._override IsNot Nothing Then Me.Override.CopyFrom(source._override)
        For Each column As UltraGridColumn In source.Columns
            If Me.Columns.Exists(column.Key) Then Me.Columns(column.Key).CopyFrom(column)
        Next
    End Sub
#End Region

#Region "Columns"
    Public ReadOnly Property Columns() As ColumnsCollection
        Get
            If Me._columns Is Nothing Then Me._columns = New ColumnsCollection(Me)
            Return Me._columns
        End Get
    End Property

    Friend ReadOnly Property ColumnsVersion() As Integer
        Get
            Return Me._columnsVersion
        End Get
    End Property

    ' Called by the columns collection whenever a column is added or removed.
    Friend Sub OnColumnsChanged()
        Me._columnsVersion += 1
        Me._orderedHeaders = Nothing
        If Me._layout IsNot Nothing Then Me._layout.DirtyMetrics()
    End Sub

    Public ReadOnly Property List() As IList
        Get
            Return Me._list
        End Get
    End Property

    ' Makes the band's bound columns follow the list's item properties; unbound columns stay.
    Friend Sub BindList(ByVal list As IList)
        Me._list = list
        Dim props As PropertyDescriptorCollection = Nothing
        If TypeOf list Is ITypedList Then
            props = CType(list, ITypedList).GetItemProperties(Nothing)
        ElseIf list IsNot Nothing AndAlso list.Count > 0 Then
            props = TypeDescriptor.GetProperties(list(0))
        End If
        If props Is Nothing Then Return
        Dim bound As New ArrayList()
        For Each prop As PropertyDescriptor In props
            If GetType(IList).IsAssignableFrom(prop.PropertyType) Then Continue For
            bound.Add(prop)
            If Me.Columns.Exists(prop.Name) Then
                Me.Columns(prop.Name).SetPropertyDescriptor(prop)
            Else
                Me.Columns.AddBound(prop)
            End If
        Next
        For Each column As UltraGridColumn In Me.Columns.ToArray()
            If column.IsBound AndAlso Not bound.Contains(column.PropertyDescriptor) Then Me.Columns.Remove(column)
        Next
    End Sub

    ' The nearest visible column before (-1) or after (1) the given one in visible order.
    Friend Function GetAdjacentVisibleColumn(ByVal column As UltraGridColumn, ByVal direction As Integer) As UltraGridColumn
        Dim headers As HeadersCollection = Me.OrderedColumnHeaders
        Dim index As Integer = If(column Is Nothing, If(direction > 0, -1, headers.Count), headers.IndexOf(column.Header))
        index += direction
        While index >= 0 AndAlso index < headers.Count
            If Not headers(index).Hidden Then Return headers(index).Column
            index += direction
        End While
        Return Nothing
    End Function

    Friend Function GetSerializedColumnID(ByVal column As UltraGridColumn) As SerializedColumnID
        Return New SerializedColumnID(column.Key, column.Index)
    End Function

    Friend Function GetColumnBySerializedColumnID(ByVal id As SerializedColumnID) As UltraGridColumn
        If id Is Nothing Then Return Nothing
        If id.Key IsNot Nothing AndAlso Me.Columns.Exists(id.Key) Then Return Me.Columns(id.Key)
        If id.Index >= 0 AndAlso id.Index < Me.Columns.Count Then Return Me.Columns(id.Index)
        Return Nothing
    End Function
#End Region

#Region "Headers and sorting"
    Public ReadOnly Property Header() As BandHeader
        Get
            If Me._header Is Nothing Then Me._header = New BandHeader(Me)
            Return Me._header
        End Get
    End Property

    ' The column and group headers ordered by visible position.
    Friend ReadOnly Property OrderedHeaders() As HeadersCollection
        Get
            If Me._orderedHeaders Is Nothing Then
                Me._orderedHeaders = New HeadersCollection(Me.Columns.Count)
                Dim headers As New ArrayList()
                If Me.GroupsDisplayed Then
                    For Each group As UltraGridGroup In Me.Groups
                        headers.Add(group.Header)
                    Next
                Else
                    For Each column As UltraGridColumn In Me.Columns
                        headers.Add(column.Header)
                    Next
                End If
                headers.Sort(New HeaderPositionComparer())
                For i As Integer = 0 To headers.Count - 1
                    CType(headers(i), HeaderBase).SetVisiblePosition(i)
                    Me._orderedHeaders.InternalAdd(headers(i))
                Next
            End If
            Return Me._orderedHeaders
        End Get
    End Property

    Friend ReadOnly Property OrderedColumnHeaders() As HeadersCollection
        Get
            If Me.GroupsDisplayed Then
                Dim result As New HeadersCollection(Me.Columns.Count)
                For Each header As HeaderBase In Me.OrderedHeaders
                    For Each column As UltraGridColumn In header.Group.Columns
                        result.InternalAdd(column.Header)
                    Next
                Next
                Return result
            End If
            Return Me.OrderedHeaders
        End Get
    End Property

    Friend Sub DirtyBandHeaders()
        Me._orderedHeaders = Nothing
        If Me._layout IsNot Nothing Then Me._layout.DirtyScrollRegions(True)
    End Sub

    Private Class HeaderPositionComparer
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As HeaderBase = CType(x, HeaderBase), b As HeaderBase = CType(y, HeaderBase)
            Dim result As Integer = a.RequestedPosition.CompareTo(b.RequestedPosition)
            If result = 0 Then result = a.Stamp.CompareTo(b.Stamp)
            Return result
        End Function
    End Class

    Public ReadOnly Property SortedColumns() As SortedColumnsCollection
        Get
            If Me._sortedColumns Is Nothing Then Me._sortedColumns = New SortedColumnsCollection(Me)
            Return Me._sortedColumns
        End Get
    End Property

    Friend ReadOnly Property HasGroupBySortColumns() As Boolean
        Get
            If Me._sortedColumns Is Nothing Then Return False
            For Each column As UltraGridColumn In Me._sortedColumns
                If column.IsGroupByColumn Then Return True
            Next
            Return False
        End Get
    End Property

    ' Re-sorts the rows after the sorted columns changed and raises AfterSortChange.
    Friend Sub OnSortChanged()
        If Me._layout Is Nothing Then Return
        Dim rows As RowsCollection = Me._layout.GetRows(True)
        If rows IsNot Nothing AndAlso rows.Band Is Me Then rows.Sort()
        ' The regions start again from the first row.
        For Each rsr As RowScrollRegion In Me._layout.RowScrollRegions
            rsr.SetDirtyState(True, True)
        Next
        Me._layout.DirtyScrollRegions(True)
        Dim grid As UltraGrid = TryCast(Me._layout.Grid, UltraGrid)
        If grid IsNot Nothing Then grid.RaiseGridEvent(GridEventIds.AfterSortChange, New BandEventArgs(Me))
    End Sub
#End Region

#Region "Groups"
    Public ReadOnly Property Groups() As GroupsCollection
        Get
            If Me._groups Is Nothing Then Me._groups = New GroupsCollection(Me)
            Return Me._groups
        End Get
    End Property

    Friend ReadOnly Property GroupsDisplayed() As Boolean
        Get
            Return Me._groups IsNot Nothing AndAlso Me._groups.Count > 0 AndAlso Not Me._cardView
        End Get
    End Property

    Friend ReadOnly Property GroupHeadersVisibleResolved() As Boolean
        Get
            Return Me.GroupsDisplayed
        End Get
    End Property

    Friend ReadOnly Property GroupHeaderHeight() As Integer
        Get
            Return If(Me.GroupHeadersVisibleResolved, Me.ColHeaderHeight, 0)
        End Get
    End Property

    ' Puts the groups in the order of the group headers in the list.
    Friend Sub ki(ByVal groupHeaders As ArrayList)
        For i As Integer = 0 To groupHeaders.Count - 1
            CType(groupHeaders(i), GroupHeader).VisiblePosition = i
        Next
        Me.DirtyBandHeaders()
    End Sub

    ' The group headers in visible order.
    Friend Function il() As ArrayList
        Dim result As New ArrayList()
        For Each header As HeaderBase In Me.OrderedHeaders
            If header.IsGroup Then result.Add(header)
        Next
        Return result
    End Function
#End Region

#Region "Settings"
    Public ReadOnly Property Override() As UltraGridOverride
        Get
            If Me._override Is Nothing Then
                Me._override = New UltraGridOverride()
                AddHandler Me._override.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._override
        End Get
    End Property

    Friend ReadOnly Property HasOverride() As Boolean
        Get
            Return Me._override IsNot Nothing
        End Get
    End Property

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me.NotifyPropChange(PropertyIds.Override, propChange)
        If Me._layout IsNot Nothing Then Me._layout.DirtyMetrics()
    End Sub

    ' The band's override value when set, else the layout's, else the default.
    Private Function Resolve(Of T)(ByVal getter As Func(Of UltraGridOverride, T), ByVal isDefault As Func(Of T, Boolean), ByVal defaultValue As T) As T
        If Me._override IsNot Nothing Then
            Dim value As T = getter(Me._override)
            If Not isDefault(value) Then Return value
        End If
        If Me._layout IsNot Nothing AndAlso Me._layout.HasOverride Then
            Dim value As T = getter(Me._layout.Override)
            If Not isDefault(value) Then Return value
        End If
        Return defaultValue
    End Function

    Friend ReadOnly Property AllowDeleteResolved() As Boolean
        Get
            Return Me.Resolve(Function(o) o.AllowDelete, Function(v) v = DefaultableBoolean.Default, DefaultableBoolean.True) = DefaultableBoolean.True
        End Get
    End Property

    Friend ReadOnly Property AllowUpdateResolved() As Boolean
        Get
            Return Me.Resolve(Function(o) o.AllowUpdate, Function(v) v = DefaultableBoolean.Default, DefaultableBoolean.True) = DefaultableBoolean.True
        End Get
    End Property

    Friend ReadOnly Property AllowGroupMovingResolved() As AllowGroupMoving
        Get
            Return Me.Resolve(Function(o) o.AllowGroupMoving, Function(v) v = AllowGroupMoving.Default, AllowGroupMoving.WithinBand)
        End Get
    End Property

    Friend ReadOnly Property CellClickActionResolved() As CellClickAction
        Get
            Return Me.Resolve(Function(o) o.CellClickAction, Function(v) v = CellClickAction.Default, CellClickAction.Edit)
        End Get
    End Property

    Friend ReadOnly Property HeaderClickActionResolved() As HeaderClickAction
        Get
            Return Me.Resolve(Function(o) o.HeaderClickAction, Function(v) v = HeaderClickAction.Default, HeaderClickAction.SortSingle)
        End Get
    End Property

    Friend ReadOnly Property SelectTypeRowResolved() As SelectType
        Get
            Return Me.Resolve(Function(o) o.SelectTypeRow, Function(v) v = SelectType.Default, SelectType.Extended)
        End Get
    End Property

    Friend ReadOnly Property SelectTypeCellResolved() As SelectType
        Get
            Return Me.Resolve(Function(o) o.SelectTypeCell, Function(v) v = SelectType.Default, SelectType.Extended)
        End Get
    End Property

    Friend ReadOnly Property SelectTypeColResolved() As SelectType
        Get
            Return Me.Resolve(Function(o) o.SelectTypeCol, Function(v) v = SelectType.Default, SelectType.Extended)
        End Get
    End Property

    Friend ReadOnly Property BorderStyleRowResolved() As UIElementBorderStyle
        Get
            Return Me.Resolve(Function(o) o.BorderStyleRow, Function(v) v = UIElementBorderStyle.Default, UIElementBorderStyle.Solid)
        End Get
    End Property

    Friend ReadOnly Property BorderStyleCellResolved() As UIElementBorderStyle
        Get
            Return Me.Resolve(Function(o) o.BorderStyleCell, Function(v) v = UIElementBorderStyle.Default, UIElementBorderStyle.Solid)
        End Get
    End Property

    Friend ReadOnly Property BorderStyleHeaderResolved() As UIElementBorderStyle
        Get
            Return Me.Resolve(Function(o) o.BorderStyleHeader, Function(v) v = UIElementBorderStyle.Default, If(Me._layout Is Nothing, UIElementBorderStyle.RaisedSoft, Me._layout.BorderStyleHeaderDefault))
        End Get
    End Property

    Friend ReadOnly Property BorderStyleCardAreaResolved() As UIElementBorderStyle
        Get
            Return Me.BorderStyleRowResolved
        End Get
    End Property

    Friend ReadOnly Property GroupByRowBorderStyleResolved() As UIElementBorderStyle
        Get
            Return Me.BorderStyleRowResolved
        End Get
    End Property

    Friend ReadOnly Property CellSpacingResolved() As Integer
        Get
            Return Math.Max(0, Me.Resolve(Function(o) o.CellSpacing, Function(v) v < 0, 0))
        End Get
    End Property

    Friend ReadOnly Property RowSpacingResolved() As Integer
        Get
            Return Math.Max(0, Me.Resolve(Function(o) o.RowSpacing, Function(v) v < 0, 0))
        End Get
    End Property

    ' This stand-in shows no preview text below the rows' cells.
    Friend ReadOnly Property AutoPreviewEnabled() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property ExpansionIndicatorResolved() As ShowExpansionIndicator
        Get
            Return ShowExpansionIndicator.Never
        End Get
    End Property

    Friend ReadOnly Property TipStyleCellResolved() As TipStyle
        Get
            Return Me.Resolve(Function(o) o.TipStyleCell, Function(v) v = TipStyle.Default, TipStyle.Show)
        End Get
    End Property

    Friend ReadOnly Property RowSizingAreaResolved() As RowSizingArea
        Get
            Return RowSizingArea.RowSelectorsOnly
        End Get
    End Property

    Friend ReadOnly Property IsRowSizingFixed() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend ReadOnly Property HasRowSelectors() As Boolean
        Get
            Return Me.Resolve(Function(o) o.RowSelectors, Function(v) v = DefaultableBoolean.Default, DefaultableBoolean.True) = DefaultableBoolean.True
        End Get
    End Property

    Friend ReadOnly Property RowSelectorExtent() As Integer
        Get
            Return If(Me.HasRowSelectors AndAlso Not Me._cardView, RowSelectorWidth, 0)
        End Get
    End Property

    ' Room left of the rows for expansion indicators and connectors (only with child bands).
    Friend ReadOnly Property PreRowAreaExtent() As Integer
        Get
            If Me._layout Is Nothing OrElse Not Me._layout.ViewStyleImpl.IsMultiBandDisplay Then Return 0
            Return IndentationRowConnector
        End Get
    End Property

    Friend ReadOnly Property DefaultColWidthResolved() As Integer
        Get
            Dim width As Integer = Me.Resolve(Function(o) o.DefaultColWidth, Function(v) v <= 0, 100)
            Return width
        End Get
    End Property

    Friend ReadOnly Property GroupByRowPaddingResolved() As Integer
        Get
            Return 2
        End Get
    End Property

    Friend ReadOnly Property GroupByRowDescriptionMaskResolved() As String
        Get
            Return "[caption] : [value] ([count])"
        End Get
    End Property

    Friend ReadOnly Property HideGroupByRowsWithNoVisibleChildren() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal value As Boolean)
            Me._hidden = value
            Me.NotifyPropChange(PropertyIds.Hidden)
        End Set
    End Property

    Friend ReadOnly Property HiddenResolved() As Boolean
        Get
            If Me._hidden Then Return True
            If Me._layout IsNot Nothing AndAlso Me._layout.ViewStyle = ViewStyle.SingleBand AndAlso Me._parentBand IsNot Nothing Then Return True
            Return Me._parentBand IsNot Nothing AndAlso Me._parentBand.HiddenResolved
        End Get
    End Property

    Public Property CardView() As Boolean
        Get
            Return Me._cardView
        End Get
        Set(ByVal value As Boolean)
            Me._cardView = value
            Me.NotifyPropChange(PropertyIds.CardView)
        End Set
    End Property

    Public ReadOnly Property CardSettings() As UltraGridCardSettings
        Get
            If Me._cardSettings Is Nothing Then Me._cardSettings = New UltraGridCardSettings()
            Return Me._cardSettings
        End Get
    End Property

    Friend ReadOnly Property HasCardSettings() As Boolean
        Get
            Return Me._cardSettings IsNot Nothing
        End Get
    End Property

    Friend ReadOnly Property CardSpacingHorizontal() As Integer
        Get
            Return Me.CardSettings.CardSpacing
        End Get
    End Property

    Friend ReadOnly Property CardSpacingVertical() As Integer
        Get
            Return Me.CardSettings.CardSpacing
        End Get
    End Property

    Public Property HeaderVisible() As Boolean
        Get
            Return Me._headerVisible
        End Get
        Set(ByVal value As Boolean)
            Me._headerVisible = value
            Me.NotifyPropChange(PropertyIds.HeaderVisible)
        End Set
    End Property

    Public Property ColHeadersVisible() As Boolean
        Get
            Return Me._colHeadersVisible
        End Get
        Set(ByVal value As Boolean)
            Me._colHeadersVisible = value
            Me.NotifyPropChange(PropertyIds.ColHeadersVisible)
        End Set
    End Property

    Friend ReadOnly Property ColHeadersVisibleResolved() As Boolean
        Get
            Return Me._colHeadersVisible AndAlso Not Me._cardView
        End Get
    End Property

    Public Property AddButtonCaption() As String
        Get
            Return Me._addButtonCaption
        End Get
        Set(ByVal value As String)
            Me._addButtonCaption = value
            Me.NotifyPropChange(PropertyIds.AddButtonCaption)
        End Set
    End Property

    Friend ReadOnly Property AddButtonCaptionResolved() As String
        Get
            If Me._addButtonCaption IsNot Nothing AndAlso Me._addButtonCaption.Length > 0 Then Return Me._addButtonCaption
            Return Me.Key
        End Get
    End Property

    Public Property AddButtonToolTipText() As String
        Get
            Return Me._addButtonToolTipText
        End Get
        Set(ByVal value As String)
            Me._addButtonToolTipText = value
        End Set
    End Property

    Friend ReadOnly Property AddNewBoxButtonEnabledResolved() As Boolean
        Get
            Return Me.Resolve(Function(o) o.AllowAddNew, Function(v) v = AllowAddNew.Default, AllowAddNew.Yes) = AllowAddNew.Yes AndAlso TypeOf Me._list Is IBindingList AndAlso CType(Me._list, IBindingList).AllowNew
        End Get
    End Property

    Public Property ScrollTipField() As String
        Get
            Return Me._scrollTipField
        End Get
        Set(ByVal value As String)
            Me._scrollTipField = value
        End Set
    End Property

    Friend ReadOnly Property ScrollTipsEnabled() As Boolean
        Get
            Return Me._scrollTipField IsNot Nothing AndAlso Me._scrollTipField.Length > 0 AndAlso Me.Columns.Exists(Me._scrollTipField)
        End Get
    End Property

    Friend ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Not Me.AllowUpdateResolved OrElse (TypeOf Me._list Is IBindingList AndAlso Not CType(Me._list, IBindingList).AllowEdit)
        End Get
    End Property

    Friend ReadOnly Property IsFilterActive() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Function GetRowFilterHeader(ByVal row As UltraGridRow) As HeaderBase
        Return Nothing
    End Function

    ' Adds a new row to the bound list and makes it active.
    Friend Function BeginAddNewRow() As UltraGridRow
        Dim bindingList As IBindingList = TryCast(Me._list, IBindingList)
        If bindingList Is Nothing OrElse Not bindingList.AllowNew Then Return Nothing
        Dim item As Object = bindingList.AddNew()
        Dim row As UltraGridRow = Me._layout.Rows.GetRowWithListIndex(bindingList.IndexOf(item))
        If row IsNot Nothing Then row.Activate()
        Return row
    End Function

    Friend Sub ResolveRowAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me._override IsNot Nothing Then Me._override.ResolveRowAppearance(appData, request)
        If Me._layout IsNot Nothing AndAlso Me._layout.HasOverride Then Me._layout.Override.ResolveRowAppearance(appData, request)
    End Sub

    Friend Sub ResolveHeaderAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me._override IsNot Nothing Then Me._override.ResolveHeaderAppearance(appData, request)
        If Me._layout IsNot Nothing AndAlso Me._layout.HasOverride Then Me._layout.Override.ResolveHeaderAppearance(appData, request)
    End Sub

    Friend Sub ResolveCellAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me._override IsNot Nothing Then Me._override.ResolveCellAppearance(appData, request)
        If Me._layout IsNot Nothing AndAlso Me._layout.HasOverride Then Me._layout.Override.ResolveCellAppearance(appData, request)
    End Sub
#End Region

#Region "Metrics"
    Friend Function GetFontLineSpacing() As Integer
        Return If(Me._layout Is Nothing, 13, Me._layout.Grid.Font.Height)
    End Function

    Friend Function GetDefaultRowHeight() As Integer
        Return Me.GetFontLineSpacing() + 4 + 2 * Me._layout.GetBorderThickness(Me.BorderStyleCellResolved)
    End Function

    Friend ReadOnly Property RowHeightResolved() As Integer
        Get
            Dim height As Integer = Me.Resolve(Function(o) o.DefaultRowHeight, Function(v) v <= 0, 0)
            Return If(height > 0, height, Me.GetDefaultRowHeight())
        End Get
    End Property

    ' The height of one row (rows = 1) or of several; card view shows cards as tall as their cells.
    Friend Function GetHeight(ByVal rows As Integer) As Integer
        If Me._cardView Then
            Dim height As Integer = 0
            For Each column As UltraGridColumn In Me.Columns
                If Not column.Hidden Then height += column.CardCellHeight
            Next
            Return height * rows
        End If
        Return Me.RowHeightResolved * rows
    End Function

    Friend Sub SetRowExtent(ByVal row As UltraGridRow, ByVal height As Integer, ByVal userAction As Boolean)
        row.Height = Math.Max(row.MinRowHeight, height)
    End Sub

    Friend ReadOnly Property ColHeaderHeight() As Integer
        Get
            If Me._layout Is Nothing Then Return 0
            Dim appData As New AppearanceData()
            Dim flags As AppearancePropFlags = AppearancePropFlags.FontData
            Me.ResolveHeaderAppearance(appData, New AppearanceRequest(GetType(ColumnHeader), flags))
            Return Me._layout.GetFontHeightWithAttributes(appData) + 4 + 2 * Me._layout.GetBorderThickness(Me.BorderStyleHeaderResolved)
        End Get
    End Property

    ' The height of the band header, group headers and column headers above the rows.
    Friend ReadOnly Property HeaderAreaHeight() As Integer
        Get
            Return Me.Header.Height + Me.GroupHeaderHeight + If(Me.ColHeadersVisibleResolved, Me.ColHeaderHeight, 0)
        End Get
    End Property

    Friend Function GetOrigin() As Integer
        Return If(Me._prevVisibleBand Is Nothing OrElse Me._layout.ViewStyle = ViewStyle.SingleBand, 0, Me.HierarchicalLevel * IndentationRowConnector)
    End Function

    Friend Function GetOrigin(ByVal origin As BandOrigin) As Integer
        Select Case origin
            Case BandOrigin.PreRowArea : Return Me.GetOrigin()
            Case BandOrigin.RowSelector : Return Me.GetOrigin() + Me.PreRowAreaExtent
            Case Else : Return Me.GetOrigin() + Me.PreRowAreaExtent + Me.RowSelectorExtent
        End Select
    End Function

    ' The width of the band from the given origin to the right edge of its last visible column.
    Friend Function GetExtent(ByVal origin As BandOrigin) As Integer
        Dim width As Integer = 0
        For Each header As HeaderBase In Me.OrderedHeaders
            If Not header.Hidden Then width += header.Extent
        Next
        If origin = BandOrigin.PreRowArea Then width += Me.PreRowAreaExtent
        If origin = BandOrigin.RowCellArea Then width -= Me.RowSelectorExtent
        Return width
    End Function

    Friend Function GetExtent() As Integer
        Return Me.GetExtent(BandOrigin.PreRowArea)
    End Function

    Friend Function GetHeaderExtent(ByVal includePreRowArea As Boolean) As Integer
        Return Me.GetExtent(If(includePreRowArea, BandOrigin.PreRowArea, BandOrigin.RowSelector))
    End Function

    Friend Sub DirtyMetrics()
        Me._orderedHeaders = Nothing
    End Sub

    ' Lays the columns out left to right in visible order.
    Friend Sub ReAlignColumns()
        Dim firstItem As HeaderBase = Nothing
        For Each header As HeaderBase In Me.OrderedHeaders
            If Not header.Hidden Then
                firstItem = header
                Exit For
            End If
        Next
        For Each header As HeaderBase In Me.OrderedHeaders
            header.SetFirstItem(header Is firstItem)
        Next
    End Sub

    ' Columns take their widths; groups take the sum of their columns.
    Friend Sub CategorizedLayout()
        For Each column As UltraGridColumn In Me.Columns
            column.Extent = If(column.Width > 0, column.Width, Me.DefaultColWidthResolved)
        Next
    End Sub
#End Region
End Class

Public Class UltraGridCardSettings
    Inherits SubObjectBase

    Private _style As CardStyle = CardStyle.MergedLabels
    Private _showCaption As Boolean = True
    Private _cardSpacing As Integer = 10

    Public Property Style() As CardStyle
        Get
            Return Me._style
        End Get
        Set(ByVal value As CardStyle)
            Me._style = value
            Me.NotifyPropChange(PropertyIds.CardView)
        End Set
    End Property

    Public Property ShowCaption() As Boolean
        Get
            Return Me._showCaption
        End Get
        Set(ByVal value As Boolean)
            Me._showCaption = value
            Me.NotifyPropChange(PropertyIds.CardView)
        End Set
    End Property

    Public Property CardSpacing() As Integer
        Get
            Return Me._cardSpacing
        End Get
        Set(ByVal value As Integer)
            Me._cardSpacing = value
            Me.NotifyPropChange(PropertyIds.CardView)
        End Set
    End Property
End Class

<Serializable()> _
Public Class SerializedColumnID
    Private _key As String
    Private _index As Integer

    Friend Sub New(ByVal key As String, ByVal index As Integer)
        Me._key = key
        Me._index = index
    End Sub

    Friend ReadOnly Property Key() As String
        Get
            Return Me._key
        End Get
    End Property

    Friend ReadOnly Property Index() As Integer
        Get
            Return Me._index
        End Get
    End Property
End Class
