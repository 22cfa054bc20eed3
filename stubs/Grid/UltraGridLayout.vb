' Stands in for the grid's layout (UltraGridLayout): bands, rows, scroll regions, appearances,
' the edit state and the metrics the UI elements lay out with.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Class UltraGridLayout
    Inherits KeyedSubObjectBase
    Implements IImageListProvider

    Private _grid As UltraGridBase
    Private _bands As BandsSerializer
    Private _rows As RowsCollection
    Private _override As UltraGridOverride
    Private _uiElement As UltraGridUIElement
    Private _rowScrollRegions As RowScrollRegionsCollection
    Private _colScrollRegions As ColScrollRegionsCollection
    Private _activeRowScrollRegion As RowScrollRegion
    Private _activeColScrollRegion As ColScrollRegion
    Private _addNewBox As AddNewBox
    Private _groupByBox As GroupByBox
    Private _appearances As AppearancesCollection
    Private _appearanceHolder As AppearanceHolder
    Private _captionAppearanceHolder As AppearanceHolder
    Private _viewStyleImpl As ScrollViewStyle
    Private _list As IList
    Private _borderStyle As UIElementBorderStyle = UIElementBorderStyle.Default
    Private _viewStyle As ViewStyle = ViewStyle.MultiBand
    Private _viewStyleBand As ViewStyleBand = ViewStyleBand.Vertical
    Private _scrollStyle As ScrollStyle = ScrollStyle.Deferred
    Private _scrollbars As Scrollbars = Scrollbars.Default
    Private _autoFitColumns As Boolean
    Private _maxColScrollRegions As Integer = 10
    Private _maxRowScrollRegions As Integer = 10
    Private _cellChildElementsCacheVersion As Integer
    Private _metricsDirty As Boolean = True

    Friend EmbeddableElementBeingEdited As EmbeddableUIElementBase
    Friend EmbeddableElementBeingEdited_ColScrollRegion As ColScrollRegion
    Friend EmbeddableElementBeingEdited_RowScrollRegion As RowScrollRegion
    Friend ForceExitEditOperationFlag As Boolean
    Friend CancellingEditOperationFlag As Boolean
    Friend LastAutoSizeEditEventArgs As CancelableAutoSizeEditEventArgs
    Friend DontFireCellChangeEvent As Boolean
    Friend InitializingAllSubItems As Boolean
    Friend SynchronizedColListsDirty As Boolean

    Friend Sub New(ByVal grid As UltraGridBase)
        Me._grid = grid
        Me._bands = New BandsSerializer(Me)
        Me._rowScrollRegions = New RowScrollRegionsCollection(Me)
        Me._colScrollRegions = New ColScrollRegionsCollection(Me)
        Me._viewStyleImpl = New ScrollViewStyle(Me)
    End Sub

#Region "Identity"
    <Browsable(False)> _
    Public ReadOnly Property Grid() As UltraGridBase
        Get
            Return Me._grid
        End Get
    End Property

    Friend ReadOnly Property IsDisplayLayout() As Boolean
        Get
            Return Me._grid IsNot Nothing AndAlso Me._grid.DisplayLayout Is Me
        End Get
    End Property

    Friend ReadOnly Property IsPrintLayout() As Boolean
        Get
            Return Not Me.IsDisplayLayout AndAlso Me._grid IsNot Nothing AndAlso Me._grid.IsPrinting
        End Get
    End Property

    Public ReadOnly Property UIElement() As UltraGridUIElement
        Get
            If Me._uiElement Is Nothing Then
                Me._uiElement = New UltraGridUIElement(Me._grid, Me, True)
                Me._uiElement.Rect = Me._grid.ClientRectangle
            End If
            Return Me._uiElement
        End Get
    End Property
#End Region

#Region "Bands and rows"
    Public ReadOnly Property Bands() As BandsCollection
        Get
            If Me._bands.Count > 0 AndAlso Me._bands(0).Layout Is Nothing Then Me._bands.InitializeLayout(Me)
            Return Me._bands
        End Get
    End Property

    <EditorBrowsable(EditorBrowsableState.Never)> _
    Public ReadOnly Property BandsSerializer() As BandsSerializer
        Get
            Return Me._bands
        End Get
    End Property

    Friend ReadOnly Property BandZero() As UltraGridBand
        Get
            If Me._bands.Count = 0 Then Me._bands.Add(New UltraGridBand(Me, Nothing, Nothing))
            ' A band the designer added to BandsSerializer joins the layout when first used.
            If Me._bands(0).Layout Is Nothing Then Me._bands.InitializeLayout(Me)
            Return Me._bands(0)
        End Get
    End Property

    Public ReadOnly Property Rows() As RowsCollection
        Get
            Return Me.GetRows(False)
        End Get
    End Property

    ' The top-level rows; with dontCreate the collection is returned only when it exists.
    Friend Function GetRows(ByVal dontCreate As Boolean) As RowsCollection
        If Me._rows Is Nothing AndAlso Not dontCreate Then
            Me._rows = New RowsCollection(Me.BandZero, Nothing)
            Me._rows.InitializeRows()
        End If
        Return Me._rows
    End Function

    ' Binds band 0 to the list: its bound columns follow the list's properties, its rows the items.
    Friend Sub Bind(ByVal list As IList)
        Dim bindingList As IBindingList = TryCast(Me._list, IBindingList)
        If bindingList IsNot Nothing Then RemoveHandler bindingList.ListChanged, AddressOf Me.OnListChanged
        Me._list = list
        bindingList = TryCast(list, IBindingList)
        If bindingList IsNot Nothing Then AddHandler bindingList.ListChanged, AddressOf Me.OnListChanged
        If list IsNot Nothing OrElse Me._bands.Count > 0 Then Me.BandZero.BindList(list)
        Me.GetRows(False).Refresh(RefreshRow.ReloadData, True)
        For Each rsr As RowScrollRegion In Me._rowScrollRegions
            rsr.SetDirtyState(True, True)
        Next
        Me.DirtyMetrics()
    End Sub

    Friend ReadOnly Property List() As IList
        Get
            Return Me._list
        End Get
    End Property

    Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        If e.ListChangedType = ListChangedType.PropertyDescriptorAdded OrElse e.ListChangedType = ListChangedType.PropertyDescriptorDeleted OrElse e.ListChangedType = ListChangedType.PropertyDescriptorChanged Then
            Me.BandZero.BindList(Me._list)
            Me.DirtyMetrics()
        End If
        If Me._rows IsNot Nothing Then Me._rows.OnListChanged(e)
        For Each rsr As RowScrollRegion In Me._rowScrollRegions
            rsr.SetDirty(True)
        Next
        Me.DirtyGridElement(True)
    End Sub
#End Region

#Region "Override and appearances"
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

    Private ReadOnly Property ImageList() As ImageList Implements IImageListProvider.ImageList
        Get
            Return If(Me._grid Is Nothing, Nothing, Me._grid.ImageList)
        End Get
    End Property

    Public ReadOnly Property Appearances() As AppearancesCollection
        Get
            If Me._appearances Is Nothing Then Me._appearances = New AppearancesCollection(Me)
            Return Me._appearances
        End Get
    End Property

    Public Property Appearance() As AppearanceBase
        Get
            Return Me.GetHolder(Me._appearanceHolder).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.GetHolder(Me._appearanceHolder).Appearance = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Public Property CaptionAppearance() As AppearanceBase
        Get
            Return Me.GetHolder(Me._captionAppearanceHolder).Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.GetHolder(Me._captionAppearanceHolder).Appearance = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Private Function GetHolder(ByRef holder As AppearanceHolder) As AppearanceHolder
        If holder Is Nothing Then
            holder = New AppearanceHolder()
            holder.Collection = Me.Appearances
            AddHandler holder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
        End If
        Return holder
    End Function

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me._cellChildElementsCacheVersion += 1
        Me.DirtyMetrics()
    End Sub

    ' The grid element's appearance: the layout's appearance over the control's colours.
    Friend Sub InitAppearanceHolder(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me._appearanceHolder IsNot Nothing AndAlso Me._appearanceHolder.HasAppearance Then
            AppearanceData.MergeAppearance(appData, Me._appearanceHolder.Appearance.Data, request.UnresolvedProps)
        End If
        Me.ResolveColors(appData, request, Me._grid.BackColor, SystemColors.ControlDark, Me._grid.ForeColor)
    End Sub

    Friend Sub ResolveCaptionAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me._captionAppearanceHolder IsNot Nothing AndAlso Me._captionAppearanceHolder.HasAppearance Then
            AppearanceData.MergeAppearance(appData, Me._captionAppearanceHolder.Appearance.Data, request.UnresolvedProps)
        End If
        Me.ResolveColors(appData, request, SystemColors.ActiveCaption, SystemColors.ControlDark, SystemColors.ActiveCaptionText)
    End Sub

    ' Fills the still unresolved colours that the appearance does not set with the given defaults.
    Friend Sub ResolveColors(ByRef appData As AppearanceData, ByVal request As AppearanceRequest, ByVal backColor As Color, ByVal borderColor As Color, ByVal foreColor As Color)
        Me.ResolveColor(appData, request, AppearancePropFlags.BackColor, backColor)
        Me.ResolveColor(appData, request, AppearancePropFlags.ForeColor, foreColor)
        Me.ResolveColor(appData, request, AppearancePropFlags.BorderColor, borderColor)
        Me.ResolveColor(appData, request, AppearancePropFlags.BorderColor3DBase, SystemColors.Control)
        Me.ResolveColor(appData, request, AppearancePropFlags.BackColorDisabled, SystemColors.Control)
        Me.ResolveColor(appData, request, AppearancePropFlags.ForeColorDisabled, SystemColors.GrayText)
    End Sub

    Friend Sub ResolveColor(ByRef appData As AppearanceData, ByVal request As AppearanceRequest, ByVal flag As AppearancePropFlags, ByVal color As Color)
        If (request.UnresolvedProps And flag) = 0 Then Return
        If Not appData.HasPropertyBeenSet(flag) Then
            Select Case flag
                Case AppearancePropFlags.BackColor : appData.BackColor = color
                Case AppearancePropFlags.ForeColor : appData.ForeColor = color
                Case AppearancePropFlags.BorderColor : appData.BorderColor = color
                Case AppearancePropFlags.BorderColor3DBase : appData.BorderColor3DBase = color
                Case AppearancePropFlags.BackColorDisabled : appData.BackColorDisabled = color
                Case AppearancePropFlags.ForeColorDisabled : appData.ForeColorDisabled = color
            End Select
        End If
        request.UnresolvedProps = request.UnresolvedProps And Not flag
    End Sub

    Friend Sub ResolveDefaultAppearance(ByRef appData As AppearanceData, ByVal request As AppearanceRequest, ByVal borderColor3DBase As Color, ByVal borderColor As Color, ByVal foreColor As Color, ByVal isHeader As Boolean)
        Me.ResolveColor(appData, request, AppearancePropFlags.BorderColor3DBase, borderColor3DBase)
        Me.ResolveColors(appData, request, If(isHeader, SystemColors.Control, SystemColors.Window), borderColor, foreColor)
    End Sub

    Friend Sub AdjustColors(ByRef appData As AppearanceData, ByVal request As AppearanceRequest, ByVal backColor As Color, ByVal borderColor As Color, ByVal foreColor As Color, ByVal isHeader As Boolean)
        Me.ResolveColors(appData, request, backColor, borderColor, foreColor)
    End Sub

    ' The band overrides' defaults for the group-by box and other layout-wide elements.
    Friend Sub MergeDefaultsFromBands(ByRef appData As AppearanceData, ByVal request As AppearanceRequest)
        If Me.HasOverride Then Me._override.ResolveHeaderAppearance(appData, request)
        Me.ResolveColors(appData, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.ControlText)
    End Sub

    Friend ReadOnly Property SizeOfImages() As Size
        Get
            If Me._grid.ImageList IsNot Nothing Then Return Me._grid.ImageList.ImageSize
            Return New Size(16, 16)
        End Get
    End Property
#End Region

#Region "Settings"
    Public Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me._borderStyle
        End Get
        Set(ByVal value As UIElementBorderStyle)
            Me._borderStyle = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Friend ReadOnly Property BorderStyleResolved() As UIElementBorderStyle
        Get
            Return If(Me._borderStyle = UIElementBorderStyle.Default, UIElementBorderStyle.Solid, Me._borderStyle)
        End Get
    End Property

    Friend ReadOnly Property BorderStyleHeaderDefault() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.RaisedSoft
        End Get
    End Property

    ' Whether the bands' headers draw borders, given the default header border style.
    Friend Function BorderStyleHeaderResolved(ByVal defaultStyle As UIElementBorderStyle) As Boolean
        Dim style As UIElementBorderStyle = If(Me.HasOverride, Me._override.BorderStyleHeader, UIElementBorderStyle.Default)
        Return Me.HasBorders(If(style = UIElementBorderStyle.Default, defaultStyle, style))
    End Function

    Public Property ViewStyle() As ViewStyle
        Get
            Return Me._viewStyle
        End Get
        Set(ByVal value As ViewStyle)
            Me._viewStyle = value
            Me.DirtyMetrics()
        End Set
    End Property

    Public Property ViewStyleBand() As ViewStyleBand
        Get
            Return Me._viewStyleBand
        End Get
        Set(ByVal value As ViewStyleBand)
            Me._viewStyleBand = value
            Me.DirtyMetrics()
        End Set
    End Property

    Friend ReadOnly Property ViewStyleImpl() As ScrollViewStyle
        Get
            Return Me._viewStyleImpl
        End Get
    End Property

    Public Property ScrollStyle() As ScrollStyle
        Get
            Return Me._scrollStyle
        End Get
        Set(ByVal value As ScrollStyle)
            Me._scrollStyle = value
        End Set
    End Property

    Public Property Scrollbars() As Scrollbars
        Get
            Return Me._scrollbars
        End Get
        Set(ByVal value As Scrollbars)
            Me._scrollbars = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Friend ReadOnly Property ScrollbarsResolved() As Scrollbars
        Get
            Return If(Me._scrollbars = Scrollbars.Default, Scrollbars.Automatic, Me._scrollbars)
        End Get
    End Property

    Friend ReadOnly Property ScrollBarLook() As Infragistics.Win.UltraWinScrollBar.ScrollBarLook
        Get
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property PriorityScrolling() As Boolean
        Get
            Return False
        End Get
    End Property

    ' Scrolling repaints the region; its pixels are not moved.
    Friend ReadOnly Property IsBackgroundScrollable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property AutoFitColumns() As Boolean
        Get
            Return Me._autoFitColumns
        End Get
        Set(ByVal value As Boolean)
            Me._autoFitColumns = value
            Me.DirtyMetrics()
        End Set
    End Property

    Public Property MaxColScrollRegions() As Integer
        Get
            Return Me._maxColScrollRegions
        End Get
        Set(ByVal value As Integer)
            Me._maxColScrollRegions = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Public Property MaxRowScrollRegions() As Integer
        Get
            Return Me._maxRowScrollRegions
        End Get
        Set(ByVal value As Integer)
            Me._maxRowScrollRegions = value
            Me.DirtyGridElement(True)
        End Set
    End Property

    Public ReadOnly Property AddNewBox() As AddNewBox
        Get
            If Me._addNewBox Is Nothing Then Me._addNewBox = New AddNewBox(Me)
            Return Me._addNewBox
        End Get
    End Property

    Public ReadOnly Property GroupByBox() As GroupByBox
        Get
            If Me._groupByBox Is Nothing Then Me._groupByBox = New GroupByBox(Me)
            Return Me._groupByBox
        End Get
    End Property

    Friend ReadOnly Property HasGroupByBox() As Boolean
        Get
            Return Me._groupByBox IsNot Nothing
        End Get
    End Property

    Friend ReadOnly Property Snaking() As Boolean
        Get
            Return Me.BandZero.CardView
        End Get
    End Property

    Friend ReadOnly Property MaxBandDepthEnforced() As Integer
        Get
            Dim depth As Integer = 1
            For Each band As UltraGridBand In Me._bands
                depth = Math.Max(depth, band.HierarchicalLevel + 1)
            Next
            Return depth
        End Get
    End Property

    Friend ReadOnly Property RowConnectorColor() As Color
        Get
            Return SystemColors.ControlDark
        End Get
    End Property

    Friend ReadOnly Property RowConnectorBorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.Dotted
        End Get
    End Property

    Friend ReadOnly Property SplitterBarWidth() As Integer
        Get
            Return 6
        End Get
    End Property

    Friend ReadOnly Property CachedCaptionHeight() As Integer
        Get
            Return Me._grid.Font.Height + 6
        End Get
    End Property

    Friend ReadOnly Property AddNewBoxMaxHeight() As Integer
        Get
            Return Me.AddNewBox.ButtonHeight + 2 * AddNewBox.MINOFFSET_NEWBUTTON_Y
        End Get
    End Property

    Friend ReadOnly Property CellChildElementsCacheVersion() As Integer
        Get
            Return Me._cellChildElementsCacheVersion
        End Get
    End Property

    Friend Sub BumpGrayChangeNumber()
        Me._cellChildElementsCacheVersion += 1
    End Sub

    Friend Sub BumpScrollableRowCountVersion()
        Me.DirtyScrollRegions(False)
    End Sub

    Friend Sub ColFormatInfoChanged(Optional ByVal column As UltraGridColumn = Nothing)
        Me._cellChildElementsCacheVersion += 1
        Me.DirtyGridElement(False)
    End Sub

    Friend Sub RowFormatInfoChangedNotification(Optional ByVal band As UltraGridBand = Nothing)
        Me._cellChildElementsCacheVersion += 1
        Me.DirtyGridElement(False)
    End Sub
#End Region

#Region "Borders and fonts"
    Friend Function HasBorders(ByVal style As UIElementBorderStyle) As Boolean
        Return style <> UIElementBorderStyle.None AndAlso style <> UIElementBorderStyle.Default
    End Function

    Friend Function NonAnimatedIsBorderStyleVisible(ByVal style As UIElementBorderStyle) As Boolean
        Return Me.HasBorders(style)
    End Function

    ' Border styles drawn as separate single lines between neighbours.
    Friend Function IsBorderStyleSpecialSeparate(ByVal style As UIElementBorderStyle) As Boolean
        Return style = UIElementBorderStyle.Solid OrElse style = UIElementBorderStyle.Dotted OrElse style = UIElementBorderStyle.Dashed
    End Function

    Friend Function GetBorderThickness(ByVal style As UIElementBorderStyle) As Integer
        Select Case style
            Case UIElementBorderStyle.None, UIElementBorderStyle.Default : Return 0
            Case UIElementBorderStyle.Inset, UIElementBorderStyle.Raised, UIElementBorderStyle.Etched, UIElementBorderStyle.Thick : Return 2
            Case Else : Return 1
        End Select
    End Function

    Friend Function Get3DBorderThickness(ByVal style As UIElementButtonStyle) As Integer
        Return If(style = UIElementButtonStyle.Flat OrElse style = UIElementButtonStyle.FlatBorderless, 1, 2)
    End Function

    Friend Function CalculateMarginsForBorderStyle(ByVal style As UIElementBorderStyle) As Integer
        Return Me.GetBorderThickness(style)
    End Function

    Friend Function GetFontHeightWithAttributes(ByVal appData As AppearanceData) As Integer
        Dim font As Font = Me._grid.Font
        If appData.HasFontData Then
            Dim created As Font = appData.CreateFont(font)
            If created IsNot Nothing Then
                Dim h As Integer = created.Height
                created.Dispose()
                Return h
            End If
        End If
        Return font.Height
    End Function

    Friend Function GetResolvedPreferredSize(ByVal appData As AppearanceData, ByVal text As String) As Size
        Dim font As Font = Me._grid.Font
        Dim created As Font = If(appData.HasFontData, appData.CreateFont(font), Nothing)
        Try
            Return TextRenderer.MeasureText(text, If(created, font))
        Finally
            If created IsNot Nothing Then created.Dispose()
        End Try
    End Function
#End Region

#Region "Scroll regions"
    Public ReadOnly Property RowScrollRegions() As RowScrollRegionsCollection
        Get
            Me.VerifyRowScrollRegions(False, False)
            Return Me._rowScrollRegions
        End Get
    End Property

    Public ReadOnly Property ColScrollRegions() As ColScrollRegionsCollection
        Get
            Return Me.GetColScrollRegions(False)
        End Get
    End Property

    Friend Function GetColScrollRegions(ByVal dontCreate As Boolean) As ColScrollRegionsCollection
        If Me._colScrollRegions.Count = 0 AndAlso Not dontCreate Then Me._colScrollRegions.InsertInternal(New ColScrollRegion(Me._colScrollRegions), 0)
        Return Me._colScrollRegions
    End Function

    Friend Function bmp(ByVal dontCreate As Boolean) As ColScrollRegionsCollection
        Return Me.GetColScrollRegions(dontCreate)
    End Function

    ' Makes sure there is at least one row scroll region.
    Friend Sub VerifyRowScrollRegions(ByVal forceVerify As Boolean, ByVal verifyExtents As Boolean)
        If Me._rowScrollRegions.Count = 0 Then Me._rowScrollRegions.InsertInternal(New RowScrollRegion(Me._rowScrollRegions), 0)
        If verifyExtents Then Me.GetMostRecentClientArea(True)
    End Sub

    Public Property ActiveRowScrollRegion() As RowScrollRegion
        Get
            If Me._activeRowScrollRegion Is Nothing OrElse Not Me._rowScrollRegions.Contains(Me._activeRowScrollRegion) Then
                Me._activeRowScrollRegion = CType(Me.RowScrollRegions.FirstVisibleRegion, RowScrollRegion)
            End If
            Return Me._activeRowScrollRegion
        End Get
        Set(ByVal value As RowScrollRegion)
            Me._activeRowScrollRegion = value
        End Set
    End Property

    Public Property ActiveColScrollRegion() As ColScrollRegion
        Get
            Return Me.GetActiveColScrollRegion(False)
        End Get
        Set(ByVal value As ColScrollRegion)
            Me._activeColScrollRegion = value
        End Set
    End Property

    ' The active column region; the first visible one that has no exclusive columns by default.
    Friend Function GetActiveColScrollRegion(ByVal dontCreate As Boolean) As ColScrollRegion
        If Me._activeColScrollRegion Is Nothing OrElse Not Me._colScrollRegions.Contains(Me._activeColScrollRegion) Then
            If dontCreate AndAlso Me._colScrollRegions.Count = 0 Then Return Nothing
            Me._activeColScrollRegion = Me.GetColScrollRegions(False).GetFirstVisibleRegion(Nothing, True)
        End If
        Return Me._activeColScrollRegion
    End Function

    Friend Function GetMostRecentColScrollRegion(ByVal csr As ColScrollRegion) As ColScrollRegion
        If csr IsNot Nothing Then Return csr
        Return Me.GetActiveColScrollRegion(False)
    End Function

    Friend Function GetMostRecentColScrollRegion(ByVal dontCreate As Boolean) As ColScrollRegion
        Return Me.GetActiveColScrollRegion(dontCreate)
    End Function

    Friend Sub DirtyScrollRegions(ByVal regenerate As Boolean)
        For Each rsr As RowScrollRegion In Me._rowScrollRegions
            rsr.SetDirty(True)
        Next
        For Each csr As ColScrollRegion In Me._colScrollRegions
            csr.DirtyVisibleHeaders()
        Next
        Me.DirtyGridElement(regenerate)
    End Sub

    Friend ReadOnly Property RowScrollRange() As Integer
        Get
            Return Me.Rows.VisibleRowCount
        End Get
    End Property

    Friend Function GetRowAtScrollPosition(ByVal position As Integer) As UltraGridRow
        Return Me.Rows.GetRowAtVisibleIndex(Math.Max(0, Math.Min(position, Me.Rows.VisibleRowCount - 1)))
    End Function
#End Region

#Region "Elements and metrics"
    ' The grid element, verified so that its children are positioned.
    Friend Function GetMostRecentClientArea(ByVal verify As Boolean) As UIElement
        If Me._grid Is Nothing OrElse Not Me.IsDisplayLayout Then Return Nothing
        Dim element As UltraGridUIElement = Me.UIElement
        If verify Then
            If element.Rect <> Me._grid.ClientRectangle Then element.Rect = Me._grid.ClientRectangle
            element.VerifyChildElements(True)
        End If
        Return element
    End Function

    Friend Function GetRowElement(ByVal verify As Boolean) As UIElement
        Return Me.GetMostRecentClientArea(verify)
    End Function

    Friend Function GetRowConnectorsElement(ByVal verify As Boolean) As UIElement
        Return Me.GetMostRecentClientArea(verify)
    End Function

    Friend Function GetGroupByBoxContainerElement(ByVal verify As Boolean) As UIElement
        Return Me.GetMostRecentClientArea(verify)
    End Function

    ' The data area inside the grid element (client rectangle less borders, caption and boxes).
    Friend ReadOnly Property DataArea() As Rectangle
        Get
            Dim element As UIElement = Me.GetMostRecentClientArea(False)
            If element IsNot Nothing Then
                Dim area As UIElement = element.GetDescendant(GetType(DataAreaUIElement))
                If area IsNot Nothing Then Return area.RectInsideBorders
                Return element.RectInsideBorders
            End If
            Return Me.ClientRect
        End Get
    End Property

    Friend ReadOnly Property ClientRect() As Rectangle
        Get
            If Me._grid Is Nothing Then Return Rectangle.Empty
            Return Me._grid.ClientRectangle
        End Get
    End Property

    Friend Sub ClipToClientArea(ByRef rect As Rectangle, ByVal insideBorders As Boolean)
        Dim element As UIElement = Me.GetMostRecentClientArea(False)
        Dim clip As Rectangle = If(element Is Nothing, Me.ClientRect, If(insideBorders, element.RectInsideBorders, element.Rect))
        rect.Intersect(clip)
    End Sub

    Friend Sub DirtyGridElement()
        Me.DirtyGridElement(True, False)
    End Sub

    Friend Sub DirtyGridElement(ByVal regenerate As Boolean)
        Me.DirtyGridElement(regenerate, False)
    End Sub

    ' Marks the element tree for re-positioning and repaints the grid.
    Friend Sub DirtyGridElement(ByVal regenerate As Boolean, ByVal invalidateOnly As Boolean)
        If Not Me.IsDisplayLayout Then Return
        If Me._uiElement IsNot Nothing AndAlso Not invalidateOnly Then DirtyElementTree(Me._uiElement)
        If Me._grid.IsHandleCreated Then Me._grid.ControlForGridDisplay.Invalidate()
    End Sub

    ' Every element lays its children out again on the next paint, so rows follow sorting,
    ' scrolling and data changes.
    Private Shared Sub DirtyElementTree(ByVal element As UIElement)
        element.DirtyChildElements(False)
        For Each child As UIElement In element.ChildElements
            DirtyElementTree(child)
        Next
    End Sub

    ' Column widths and header positions are recomputed before the next layout.
    Friend Sub DirtyMetrics()
        Me._metricsDirty = True
        For Each band As UltraGridBand In Me._bands
            band.DirtyMetrics()
        Next
        Me.DirtyScrollRegions(True)
    End Sub

    Friend Sub VerifyMetrics()
        If Not Me._metricsDirty Then Return
        Me._metricsDirty = False
        Me._bands.RecalculateBandLayout()
    End Sub

    Friend Sub DirtyChildBandOrigins(ByVal band As UltraGridBand)
        Me.DirtyMetrics()
    End Sub
#End Region

#Region "Editing"
    Friend ReadOnly Property ActiveCell() As UltraGridCell
        Get
            Dim grid As UltraGrid = TryCast(Me._grid, UltraGrid)
            Return If(grid Is Nothing, Nothing, grid.ActiveCell)
        End Get
    End Property

    Friend ReadOnly Property CellInEditMode() As UltraGridCell
        Get
            Dim cell As UltraGridCell = Me.ActiveCell
            Return If(cell IsNot Nothing AndAlso cell.IsInEditMode, cell, Nothing)
        End Get
    End Property

    Friend ReadOnly Property EditorInEditMode() As EmbeddableEditorBase
        Get
            Dim cell As UltraGridCell = Me.CellInEditMode
            Return If(cell Is Nothing, Nothing, cell.Column.Editor)
        End Get
    End Property

    ' Hooks the editor's exit so the edited value is committed to the cell before it leaves edit mode.
    Friend Sub PrepareEditor(ByVal editor As EmbeddableEditorBase)
        RemoveHandler editor.BeforeExitEditMode, AddressOf Me.OnEditorBeforeExitEditMode
        AddHandler editor.BeforeExitEditMode, AddressOf Me.OnEditorBeforeExitEditMode
        RemoveHandler editor.KeyDown, AddressOf Me.OnEditorKeyDown
        AddHandler editor.KeyDown, AddressOf Me.OnEditorKeyDown
        RemoveHandler editor.KeyPress, AddressOf Me.OnEditorKeyPress
        AddHandler editor.KeyPress, AddressOf Me.OnEditorKeyPress
        RemoveHandler editor.KeyUp, AddressOf Me.OnEditorKeyUp
        AddHandler editor.KeyUp, AddressOf Me.OnEditorKeyUp
    End Sub

    ' Keys typed into a cell's editor are the grid's keys: its key events and key actions.
    Private Sub OnEditorKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Me._grid IsNot Nothing AndAlso Me.CellInEditMode IsNot Nothing Then Me._grid.OnEditorKey(e, Nothing, False)
    End Sub

    Private Sub OnEditorKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Me._grid IsNot Nothing AndAlso Me.CellInEditMode IsNot Nothing Then Me._grid.OnEditorKey(Nothing, e, False)
    End Sub

    Private Sub OnEditorKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Me._grid IsNot Nothing AndAlso Me.CellInEditMode IsNot Nothing Then Me._grid.OnEditorKey(e, Nothing, True)
    End Sub

    Private Sub OnEditorBeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.BeforeExitEditModeEventArgs)
        Dim cell As UltraGridCell = Me.CellInEditMode
        If cell Is Nothing OrElse cell.Column.Editor IsNot sender Then Return
        If Me.CancellingEditOperationFlag OrElse Not e.ApplyChanges Then Return
        Dim stayInEditMode As Boolean = False
        If Not cell.CommitEditValue(stayInEditMode, True) AndAlso stayInEditMode AndAlso Not Me.ForceExitEditOperationFlag Then e.Cancel = True
    End Sub

    Friend Sub OnEditModeExited()
        Me.ForceExitEditOperationFlag = False
        Me.CancellingEditOperationFlag = False
        Me.LastAutoSizeEditEventArgs = Nothing
        Me.EmbeddableElementBeingEdited_ColScrollRegion = Nothing
        Me.EmbeddableElementBeingEdited_RowScrollRegion = Nothing
        Me.DirtyGridElement(False)
    End Sub

    ' The row a row action moves to from the active row (the combo's key actions).
    Friend Function GetItemFromDirection(ByVal action As UltraGridAction, ByVal shift As Boolean, ByVal control As Boolean) As GridItemBase
        Dim rows As RowsCollection = Me.Rows
        Dim row As UltraGridRow = Me._grid.ActiveRow
        Dim index As Integer = If(row Is Nothing, -1, row.VisibleIndex)
        Dim page As Integer = Math.Max(1, Me.ActiveRowScrollRegion.VisibleRows.Count - 1)
        Select Case action
            Case UltraGridAction.FirstRowInGrid : index = 0
            Case UltraGridAction.LastRowInGrid : index = rows.VisibleRowCount - 1
            Case UltraGridAction.NextRow : index += 1
            Case UltraGridAction.PrevRow : index = If(index < 0, 0, index - 1)
            Case UltraGridAction.PageDownRow : index += page
            Case UltraGridAction.PageUpRow : index -= page
            Case Else : Return Nothing
        End Select
        Return rows.GetRowAtVisibleIndex(Math.Max(0, Math.Min(index, rows.VisibleRowCount - 1)))
    End Function

    ' Saves the layout's settings (the columns dialog restores them on cancel).
    Friend Sub Save(ByVal stream As IO.Stream)
        Dim writer As New IO.StreamWriter(stream)
        For Each band As UltraGridBand In Me._bands
            For Each column As UltraGridColumn In band.Columns
                writer.WriteLine(String.Join(vbTab, New String() {band.Index.ToString(), column.Key, column.Width.ToString(), column.Hidden.ToString(), column.Header.VisiblePosition.ToString(), column.Header.Caption}))
            Next
        Next
        writer.Flush()
    End Sub

    Friend Sub Load(ByVal stream As IO.Stream)
        Dim reader As New IO.StreamReader(stream)
        Dim line As String = reader.ReadLine()
        While line IsNot Nothing
            Dim parts As String() = line.Split(ControlChars.Tab)
            Dim band As UltraGridBand = Me._bands(CInt(parts(0)))
            If band.Columns.Exists(parts(1)) Then
                Dim column As UltraGridColumn = band.Columns(parts(1))
                column.Width = CInt(parts(2))
                column.Hidden = CBool(parts(3))
                column.Header.VisiblePosition = CInt(parts(4))
                column.Header.Caption = parts(5)
            End If
            line = reader.ReadLine()
        End While
    End Sub
#End Region
End Class
