' Stands in for the grid's scroll region collections, the column scroll region, the visible rows
' and headers a region shows, and the view style that fills the rows and scrolls a row region.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public MustInherit Class ScrollRegionsCollectionBase
    Inherits SubObjectsCollectionBase

    Private _layout As UltraGridLayout

    Friend Sub New(ByVal layout As UltraGridLayout)
        Me._layout = layout
    End Sub

    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me._layout
        End Get
    End Property

    Protected MustOverride ReadOnly Property MaxRegions() As Integer

    Friend ReadOnly Property FirstVisibleRegion() As ScrollRegionBase
        Get
            For Each region As ScrollRegionBase In Me.List
                If Not region.Hidden Then Return region
            Next
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property LastVisibleRegion() As ScrollRegionBase
        Get
            For i As Integer = Me.List.Count - 1 To 0 Step -1
                If Not CType(Me.List(i), ScrollRegionBase).Hidden Then Return CType(Me.List(i), ScrollRegionBase)
            Next
            Return Nothing
        End Get
    End Property

    Friend Sub InsertInternal(ByVal region As ScrollRegionBase, ByVal index As Integer)
        region.SetCollection(Me)
        Me.InternalInsert(Math.Max(0, Math.Min(index, Me.Count)), region)
    End Sub

    ' A split box shows while another region may still be split off.
    Friend ReadOnly Property IsSplitBoxVisible() As Boolean
        Get
            Return Me.MaxRegions <= 0 OrElse Me.Count < Me.MaxRegions
        End Get
    End Property

    Friend Sub RegenerateRegion()
        For Each region As ScrollRegionBase In Me.List.ToArray()
            region.RegenerateRegion()
        Next
    End Sub
End Class

Public Class RowScrollRegionsCollection
    Inherits ScrollRegionsCollectionBase

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As RowScrollRegion
        Get
            Return CType(Me.List(index), RowScrollRegion)
        End Get
    End Property

    Protected Overrides ReadOnly Property MaxRegions() As Integer
        Get
            Return Me.Layout.MaxRowScrollRegions
        End Get
    End Property

    Friend Sub DirtyAllVisibleRows()
        For Each rsr As RowScrollRegion In Me.List
            rsr.SetDirty(True)
        Next
    End Sub
End Class

Public Class ColScrollRegionsCollection
    Inherits ScrollRegionsCollectionBase

    Friend Sub New(ByVal layout As UltraGridLayout)
        MyBase.New(layout)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ColScrollRegion
        Get
            Return CType(Me.List(index), ColScrollRegion)
        End Get
    End Property

    Protected Overrides ReadOnly Property MaxRegions() As Integer
        Get
            Return Me.Layout.MaxColScrollRegions
        End Get
    End Property

    ' Rebuilds every region's visible headers before the data area lays its regions out.
    Friend Sub ye()
        For Each csr As ColScrollRegion In Me.List
            csr.xc()
        Next
    End Sub

    ' The visible region under the x coordinate (the last one when right of all of them).
    Friend Function xz(ByVal x As Integer) As ColScrollRegion
        Dim found As ColScrollRegion = Nothing
        For Each csr As ColScrollRegion In Me.List
            If Not csr.Hidden Then
                found = csr
                If x < csr.Origin + csr.Extent Then Exit For
            End If
        Next
        Return found
    End Function

    ' The first visible region; with skipExclusive the first that has no exclusive columns.
    Friend Function GetFirstVisibleRegion(ByVal exclude As ColScrollRegion, ByVal skipExclusive As Boolean) As ColScrollRegion
        For Each csr As ColScrollRegion In Me.List
            If Not csr.Hidden AndAlso csr IsNot exclude AndAlso Not (skipExclusive AndAlso csr.HasExclusiveItems) Then Return csr
        Next
        Return CType(Me.FirstVisibleRegion, ColScrollRegion)
    End Function

    Friend Function HasHorizontalScrollbar(ByVal verify As Boolean) As Boolean
        For Each csr As ColScrollRegion In Me.List
            If Not csr.Hidden AndAlso csr.RequiresRegeneration() Then Return True
        Next
        Return False
    End Function
End Class

Public Class ColScrollRegion
    Inherits ScrollRegionBase

    Private Const SmallScrollStep As Integer = 20
    Private _position As Integer
    Private _visibleHeaders As VisibleHeadersCollection
    Private _headersDirty As Boolean = True

    Friend Sub New(ByVal colScrollRegions As ColScrollRegionsCollection)
        MyBase.New(colScrollRegions)
    End Sub

    Public Sub New(ByVal extent As Integer)
        Me.Extent = extent
    End Sub

    Protected Overrides ReadOnly Property IsVerticalScrollbar() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Rect() As Rectangle
        Get
            Dim dataRect As Rectangle = Me.Layout.DataArea
            dataRect.Width = Me.Extent
            dataRect.X = Me.Origin
            Return dataRect
        End Get
    End Property

    Public ReadOnly Property Width() As Integer
        Get
            Return Me.Extent
        End Get
    End Property

    ' How far the region is scrolled to the right, in pixels.
    Public Property Position() As Integer
        Get
            Return Me._position
        End Get
        Set(ByVal value As Integer)
            value = Math.Max(0, Math.Min(value, Me.Range - Me.VisibleWidth))
            If value = Me._position Then Return
            Me._position = value
            Me.ResetScrollInfo()
            Me.Layout.DirtyGridElement(True)
        End Set
    End Property

    Friend ReadOnly Property Index() As Integer
        Get
            Return Me.Collection.IndexOf(Me)
        End Get
    End Property

#Region "Visible headers"
    Public ReadOnly Property VisibleHeaders() As VisibleHeadersCollection
        Get
            If Me._visibleHeaders Is Nothing Then Me._visibleHeaders = New VisibleHeadersCollection()
            If Me._headersDirty Then Me.xc()
            Return Me._visibleHeaders
        End Get
    End Property

    Friend Sub DirtyVisibleHeaders()
        Me._headersDirty = True
    End Sub

    ' Lays out the headers the region shows: its exclusive headers when it has any, else every
    ' visible header that is not exclusive to another region.
    Friend Sub xc()
        If Me._visibleHeaders Is Nothing Then Me._visibleHeaders = New VisibleHeadersCollection()
        Me._headersDirty = False
        Me._visibleHeaders.ClearInternal()
        Dim layout As UltraGridLayout = Me.Layout
        If layout Is Nothing OrElse layout.Bands.Count = 0 Then Return
        layout.VerifyMetrics()
        Dim x As Integer = 0
        For Each band As UltraGridBand In layout.Bands
            If band.HiddenResolved Then Continue For
            x = band.GetOrigin() + band.PreRowAreaExtent
            For Each header As HeaderBase In band.OrderedHeaders
                If header.Hidden Then Continue For
                Dim exclusive As ColScrollRegion = header.ExclusiveColScrollRegion
                If Me.HasExclusiveItems Then
                    If exclusive IsNot Me Then Continue For
                ElseIf exclusive IsNot Nothing AndAlso exclusive.Collection Is Me.Collection Then
                    Continue For
                End If
                Me._visibleHeaders.AddInternal(New VisibleHeader(header, x))
                x += header.Extent
            Next
            If layout.ViewStyle = ViewStyle.SingleBand Then Exit For
        Next
        Me._range = x
    End Sub
    Private _range As Integer

    ' The width of everything the region can show.
    Friend ReadOnly Property Range() As Integer
        Get
            If Me._headersDirty Then Me.xc()
            Return Me._range
        End Get
    End Property

    ' The region's width less the vertical scrollbar it may carry.
    Friend ReadOnly Property VisibleWidth() As Integer
        Get
            Dim width As Integer = Me.Extent
            If Me.IsLastVisibleRegion AndAlso Me.Layout.RowScrollRegions.Count > 0 AndAlso Me.Layout.RowScrollRegions(0).RowsOverflow() Then width -= SystemInformation.VerticalScrollBarWidth
            Return Math.Max(0, width)
        End Get
    End Property

    ' The header's left edge in control coordinates.
    Friend Function GetHeaderOrigin(ByVal header As HeaderBase) As Integer
        For Each vh As VisibleHeader In Me.VisibleHeaders
            If vh.Header Is header Then Return Me.Origin - Me._position + vh.Origin
        Next
        Return Me.Origin - Me._position
    End Function

    Friend ReadOnly Property ExclusiveColScrollRegion() As ColScrollRegion
        Get
            Return If(Me.HasExclusiveItems, Me, Nothing)
        End Get
    End Property

    ' The width the band's headers take in this (exclusive) region.
    Friend Function GetExclusiveScrollRegionWidthForBand(ByVal band As UltraGridBand) As Integer
        Dim width As Integer = 0
        For Each vh As VisibleHeader In Me.VisibleHeaders
            If vh.Header.Band Is band Then width += vh.Header.Extent
        Next
        Return width + band.PreRowAreaExtent
    End Function

    ' How far the band's first header in this region lies right of the band's pre-row area.
    Friend Function GetExclusiveScrollRegionOffsetForBand(ByVal band As UltraGridBand) As Integer
        For Each vh As VisibleHeader In Me.VisibleHeaders
            If vh.Header.Band Is band Then Return vh.Origin - band.GetOrigin() - band.PreRowAreaExtent
        Next
        Return 0
    End Function

    ' Scrolls so that the column's header lies inside the region.
    Public Sub ScrollColIntoView(ByVal column As UltraGridColumn)
        If column Is Nothing OrElse Me.HasExclusiveItems Then Return
        For Each vh As VisibleHeader In Me.VisibleHeaders
            If vh.Header Is column.Header Then
                Dim left As Integer = vh.Origin, right As Integer = vh.Origin + vh.Header.Extent
                If left < Me._position Then
                    Me.Position = left
                ElseIf right > Me._position + Me.VisibleWidth Then
                    Me.Position = Math.Min(left, right - Me.VisibleWidth)
                End If
                Return
            End If
        Next
    End Sub
#End Region

#Region "Scrolling"
    Friend Overrides Function ProcessScrollCore(ByVal info As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo, ByVal type As ScrollEventType, ByVal fActivateRowIfNeeded As Boolean, ByVal flag As Boolean) As Boolean
        Dim page As Integer = Math.Max(SmallScrollStep, Me.VisibleWidth - SmallScrollStep)
        Dim newPosition As Integer = Me._position
        Select Case type
            Case ScrollEventType.SmallIncrement : newPosition += SmallScrollStep
            Case ScrollEventType.SmallDecrement : newPosition -= SmallScrollStep
            Case ScrollEventType.LargeIncrement : newPosition += page
            Case ScrollEventType.LargeDecrement : newPosition -= page
            Case ScrollEventType.First : newPosition = 0
            Case ScrollEventType.Last : newPosition = Me.Range
            Case ScrollEventType.ThumbTrack, ScrollEventType.ThumbPosition : newPosition = info.Value
            Case Else : Return False
        End Select
        Dim old As Integer = Me._position
        Me.Position = newPosition
        Me.LastScrollEventType = type
        Return old <> Me._position
    End Function

    Protected Overrides Sub ResetScrollInfo()
        If Not Me.HasScrollBarInfo Then Return
        Dim info As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo = Me.ScrollBarInfo
        info.Minimum = 0
        info.Maximum = Math.Max(0, Me.Range)
        info.LargeChange = Math.Max(1, Me.VisibleWidth)
        info.Value = Math.Max(0, Math.Min(Me._position, info.Maximum))
    End Sub

    Friend Overrides Sub RegenerateRegion()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing OrElse Not grid.Visible OrElse Me.Hidden OrElse grid.FirstDraw Then Return
        If Me.Extent = Me.extentLastResize Then Return
        Me.extentLastResize = Me.Extent
        grid.RaiseGridEvent(GridEventIds.AfterColRegionSize, New ColScrollRegionEventArgs(Me))
    End Sub

    ' Whether the region needs a horizontal scrollbar.
    Friend Overrides Function RequiresRegenerationCore(ByVal force As Boolean) As Boolean
        Select Case Me.ScrollbarResolved
            Case Scrollbar.Hide : Return False
            Case Scrollbar.Show : Return True
            Case Else : Return Me.Range > Me.VisibleWidth OrElse Me._position > 0
        End Select
    End Function

    Friend Overrides Sub Resize(ByVal force As Boolean)
        If force Then Me.DirtyVisibleHeaders()
        If Me._position > 0 AndAlso Me._position > Me.Range - Me.VisibleWidth Then Me._position = Math.Max(0, Me.Range - Me.VisibleWidth)
        Me.ResetScrollInfo()
    End Sub

    Public Function Split() As ColScrollRegion
        Return Me.Split(0)
    End Function

    ' Splits the region in two; the new region of the given width goes before this one.
    Public Function Split(ByVal extent As Integer) As ColScrollRegion
        Dim layout As UltraGridLayout = Me.Layout
        If Me.SizingMode = SizingMode.Fixed Then Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_52"))
        If extent < 0 Then Throw New ArgumentOutOfRangeException(Infragistics.Shared.SR.GetString("LE_ArgumentOutOfRangeException_250"))
        If layout.MaxColScrollRegions > 0 AndAlso layout.ColScrollRegions.Count >= layout.MaxColScrollRegions Then Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_251"))
        Dim visible As Integer = If(Me.Extent > 0, Me.Extent, layout.ClientRect.Width)
        Dim splitter As Integer = layout.SplitterBarWidth
        Dim requested As Integer = If(extent > 0, extent, (visible - splitter) \ 2)
        If requested + splitter >= visible AndAlso Me.Extent > 0 Then Throw New InvalidOperationException(Infragistics.Shared.SR.GetString("LE_InvalidOperationException_56"))
        Dim region As New ColScrollRegion(CType(Me.Collection, ColScrollRegionsCollection))
        region.SetOriginAndExtent(Me.Origin, requested)
        Me.SetOriginAndExtent(Me.Origin + requested + splitter, Math.Max(0, visible - requested - splitter))
        layout.ColScrollRegions.InsertInternal(region, Me.Index)
        layout.DirtyScrollRegions(True)
        Me.NotifyPropChange(PropertyIds.ColScrollRegions)
        Return region
    End Function
#End Region
End Class

Public Class VisibleHeader
    Inherits SubObjectBase

    Private _header As HeaderBase
    Private _origin As Integer

    Friend Sub New(ByVal header As HeaderBase, ByVal origin As Integer)
        Me._header = header
        Me._origin = origin
    End Sub

    Public ReadOnly Property Header() As HeaderBase
        Get
            Return Me._header
        End Get
    End Property

    ' The header's left edge relative to the region's content.
    Friend ReadOnly Property Origin() As Integer
        Get
            Return Me._origin
        End Get
    End Property
End Class

Public Class VisibleHeadersCollection
    Inherits SubObjectsCollectionBase

    Default Public ReadOnly Property Item(ByVal index As Integer) As VisibleHeader
        Get
            Return CType(Me.List(index), VisibleHeader)
        End Get
    End Property

    Friend Sub AddInternal(ByVal header As VisibleHeader)
        Me.InternalAdd(header)
    End Sub

    Friend Sub ClearInternal()
        Me.InternalClear()
    End Sub
End Class

' A row a row scroll region shows, with its top relative to the region.
Public Class VisibleRow
    Inherits SubObjectBase

    Private _region As RowScrollRegion
    Private _row As UltraGridRow
    Private _origTop As Integer

    Friend Sub New(ByVal region As RowScrollRegion, ByVal row As UltraGridRow, ByVal origTop As Integer)
        Me._region = region
        Me._row = row
        Me._origTop = origTop
        AddHandler row.SubObjectPropChanged, AddressOf Me.OnRowPropChanged
    End Sub

    Private Sub OnRowPropChanged(ByVal propChange As PropChangeInfo)
        If Not Me._region.IsClone Then Me._region.OnVisibleRowPropChanged(Me, propChange)
    End Sub

    Protected Overrides Sub OnDispose()
        RemoveHandler Me._row.SubObjectPropChanged, AddressOf Me.OnRowPropChanged
        MyBase.OnDispose()
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return Me._row
        End Get
    End Property

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._row.Band
        End Get
    End Property

    Friend ReadOnly Property OrigTop() As Integer
        Get
            Return Me._origTop
        End Get
    End Property

    Friend Function GetOrigin() As Integer
        Return Me._origTop
    End Function

    Friend ReadOnly Property Bottom() As Integer
        Get
            Return Me._origTop + Me._row.TotalHeight
        End Get
    End Property

    Friend ReadOnly Property BottomInClient() As Integer
        Get
            Return Me._region.Origin + Me.Bottom
        End Get
    End Property

    ' Rows are laid out one per tier.
    Friend ReadOnly Property Tier() As Integer
        Get
            Return 0
        End Get
    End Property

    Friend Function CardVisibleRowCascadedHeight(ByVal includeSpacing As Boolean) As Integer
        Return Me.Bottom
    End Function

    Friend Function GetScrollableHeight() As Integer
        Return Me._row.TotalHeight
    End Function

    Friend Function IsClipped() As Boolean
        Return Me.Bottom > Me._region.GetVisibleExtent(Nothing)
    End Function

    ' Card areas carry their own scrollbar; rows do not.
    Friend Function CalcHasScrollbar(ByVal verify As Boolean) As Boolean
        Return Me.IsCardArea AndAlso Me.GetCardAreaHeight() > Me._region.Extent
    End Function

    Friend Function GetScrollbarExtent() As Integer
        Return If(Me.CalcHasScrollbar(False), SystemInformation.HorizontalScrollBarHeight, 0)
    End Function

    Friend ReadOnly Property IsCardArea() As Boolean
        Get
            Return Me._row.IsCard
        End Get
    End Property

    Friend Function GetCardAreaHeight() As Integer
        Return Me._row.Band.GetHeight(1)
    End Function

    Friend ReadOnly Property IsFirstRow() As Boolean
        Get
            Return Me._row Is Me._row.Layout.Rows.GetFirstVisibleRow()
        End Get
    End Property
End Class

Public Class VisibleRowsCollection
    Inherits SubObjectsCollectionBase

    Private _region As RowScrollRegion
    Private _dirty As Boolean

    Friend Sub New(ByVal region As RowScrollRegion)
        Me._region = region
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As VisibleRow
        Get
            Return CType(Me.List(index), VisibleRow)
        End Get
    End Property

    Friend Property Dirty() As Boolean
        Get
            Return Me._dirty
        End Get
        Set(ByVal value As Boolean)
            Me._dirty = value
            If value Then Me._region.SetDirty(True)
        End Set
    End Property

    Friend ReadOnly Property LastRow() As VisibleRow
        Get
            Return If(Me.Count = 0, Nothing, Me(Me.Count - 1))
        End Get
    End Property

    Friend Sub AddInternal(ByVal row As VisibleRow)
        Me.InternalAdd(row)
    End Sub

    Friend Sub RemoveInternal(ByVal row As VisibleRow)
        Me.InternalRemove(row)
        row.Dispose()
    End Sub

    Friend Sub ClearInternal()
        For Each row As VisibleRow In Me.List
            row.Dispose()
        Next
        Me.InternalClear()
        Me._dirty = False
    End Sub

    ' Fills the target with this collection's rows.
    Friend Overloads Sub CopyTo(ByVal target As VisibleRowsCollection)
        target.ClearInternal()
        For Each row As VisibleRow In Me.List
            target.AddInternal(New VisibleRow(target._region, row.Row, row.OrigTop))
        Next
    End Sub
End Class

' The state one scroll operation of a row region passes around.
Public Class ScrollState
    Friend ScrollType As ScrollEventType
    Friend Region As RowScrollRegion
    Friend NewValue As Integer
    Friend Minimum As Integer
    Friend Maximum As Integer
    Friend RegionRect As Rectangle
    Friend ScrolledRect As Rectangle
    Friend InvalidRect As Rectangle
    Friend ScrollDelta As Integer
    Friend InvalidateAll As Boolean
    Friend Quiet As Boolean

    Friend Sub New(ByVal scrollType As ScrollEventType, ByVal region As RowScrollRegion, ByVal newValue As Integer, ByVal minimum As Integer, ByVal maximum As Integer, ByVal regionRect As Rectangle)
        Me.ScrollType = scrollType
        Me.Region = region
        Me.NewValue = newValue
        Me.Minimum = minimum
        Me.Maximum = maximum
        Me.RegionRect = regionRect
        Me.ScrolledRect = regionRect
    End Sub
End Class

' How rows are laid out and scrolled in a row scroll region: one row below the other under the
' column headers, scrolled a row at a time.
Friend Class ScrollViewStyle
    Private _layout As UltraGridLayout

    Friend Sub New(ByVal layout As UltraGridLayout)
        Me._layout = layout
    End Sub

    Friend ReadOnly Property IsMultiBandDisplay() As Boolean
        Get
            Return Me._layout.ViewStyle = ViewStyle.MultiBand AndAlso Me._layout.Bands.Count > 1
        End Get
    End Property

    Friend ReadOnly Property HasMultiRowTiers() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property SupportsGroupByRows() As Boolean
        Get
            Return Me._layout.ViewStyleBand = ViewStyleBand.OutlookGroupBy
        End Get
    End Property

    ' The space above the first row: the band's headers.
    Friend Function GetHeaderAreaHeight() As Integer
        If Me._layout.Bands.Count = 0 Then Return 0
        Return Me._layout.BandZero.HeaderAreaHeight
    End Function

    Friend Sub FillVisibleRows(ByVal rsr As RowScrollRegion)
        Dim rows As VisibleRowsCollection = rsr.VisibleRows
        rows.ClearInternal()
        Dim y As Integer = Me.GetHeaderAreaHeight()
        Dim extent As Integer = Math.Max(rsr.Extent, 1)
        Dim row As UltraGridRow = rsr.FirstRow
        While row IsNot Nothing AndAlso y < extent
            rows.AddInternal(New VisibleRow(rsr, row, y))
            y += row.TotalHeight
            row = row.GetNextVisibleRow(False)
        End While
    End Sub

    Friend Sub InitializeVisibleRowsCollection(ByVal rsr As RowScrollRegion)
        Me.FillVisibleRows(rsr)
    End Sub

    Friend Function ResolveFirstRowHidden(ByVal rsr As RowScrollRegion, ByVal row As UltraGridRow, ByRef isValid As Boolean) As Boolean
        isValid = row.IsStillValid
        Return row.HiddenResolved
    End Function

    Friend Function GetMinimumScrollExtent() As Integer
        Return Me._layout.BandZero.RowHeightResolved
    End Function

    ' The lowest top row that still fills the region: the last rows fit below it.
    Friend Function GetMaxTopRow(ByVal rsr As RowScrollRegion) As UltraGridRow
        Dim rows As RowsCollection = Me._layout.Rows
        Dim available As Integer = rsr.GetVisibleExtent(Nothing) - Me.GetHeaderAreaHeight()
        Dim index As Integer = rows.VisibleRowCount - 1
        Dim used As Integer = 0
        While index >= 0
            Dim height As Integer = rows.GetRowAtVisibleIndex(index).TotalHeight
            If used + height > available AndAlso used > 0 Then Exit While
            used += height
            index -= 1
        End While
        Return rows.GetRowAtVisibleIndex(Math.Max(0, index + 1))
    End Function

    ' Moves the clone region's top row as the scroll type says.
    Friend Sub ProcessScroll(ByVal state As ScrollState)
        Dim rsr As RowScrollRegion = state.Region
        Dim rows As RowsCollection = Me._layout.Rows
        If rows.VisibleRowCount = 0 Then Return
        Dim first As UltraGridRow = rsr.FirstRow
        Dim firstIndex As Integer = If(first Is Nothing, 0, first.VisibleIndex)
        Dim maxIndex As Integer = Me.GetMaxTopRow(rsr).VisibleIndex
        Dim page As Integer = Math.Max(1, rsr.VisibleRows.Count - 1)
        Dim index As Integer = firstIndex
        Select Case state.ScrollType
            Case ScrollEventType.SmallIncrement : index += 1
            Case ScrollEventType.SmallDecrement : index -= 1
            Case ScrollEventType.LargeIncrement : index += page
            Case ScrollEventType.LargeDecrement : index -= page
            Case ScrollEventType.First : index = 0
            Case ScrollEventType.Last : index = maxIndex
            Case Else : Return
        End Select
        index = Math.Max(0, Math.Min(index, maxIndex))
        If index = firstIndex Then Return
        Dim delta As Integer = 0
        For i As Integer = Math.Min(index, firstIndex) To Math.Max(index, firstIndex) - 1
            delta += rows.GetRowAtVisibleIndex(i).TotalHeight
        Next
        rsr.SetTopRow(rows.GetRowAtVisibleIndex(index))
        Me.FillVisibleRows(rsr)
        state.ScrollDelta = If(index > firstIndex, -delta, delta)
        state.InvalidateAll = True
        state.InvalidRect = state.RegionRect
    End Sub

    ' Rows scroll whole, so there is no partial offset to take back.
    Friend Sub AdjustScrollOffset(ByVal state As ScrollState)
        state.Region.ScrollRowOffset = 0
        state.ScrollDelta = 0
    End Sub

    ' Fits the columns of the bands into the data area, keeping their widths' proportions.
    Friend Sub AutoSizeColumns()
        Dim available As Integer = Me._layout.DataArea.Width - SystemInformation.VerticalScrollBarWidth
        If available <= 0 Then Return
        For Each band As UltraGridBand In Me._layout.Bands
            If band.HiddenResolved Then Continue For
            Dim columns As New List(Of UltraGridColumn)
            Dim total As Integer = 0
            For Each header As HeaderBase In band.OrderedColumnHeaders
                If Not header.Hidden Then
                    columns.Add(header.Column)
                    total += header.Column.Width
                End If
            Next
            Dim room As Integer = available - band.RowSelectorExtent - band.PreRowAreaExtent - band.GetOrigin()
            If total <= 0 OrElse room <= 0 Then Continue For
            Dim used As Integer = 0
            For i As Integer = 0 To columns.Count - 1
                Dim width As Integer = If(i = columns.Count - 1, room - used, CInt(Math.Floor(columns(i).Width * CDbl(room) / total)))
                columns(i).Extent = Math.Max(1, width)
                used += columns(i).Extent
            Next
            If Me._layout.ViewStyle = ViewStyle.SingleBand Then Exit For
        Next
    End Sub
End Class

' Tells its owner when the rows it scrolls are set (child bands are not shown by this grid's view).
Public Class ScrollableRowCountManager
    Private _owner As IScrollableChildBand

    Friend Sub New(ByVal parent As ScrollableRowCountManager, ByVal owner As IScrollableChildBand, ByVal isChildBand As Boolean)
        Me._owner = owner
    End Sub

    Friend Sub SetDataList(ByVal rows As RowsCollection)
        Me._owner.OnScrollableRowCountChanged()
    End Sub
End Class

Public Interface IScrollableChildBand
    ReadOnly Property CanScrollChildRows() As Boolean
    ReadOnly Property Layout() As UltraGridLayout
    ReadOnly Property ScrollableRowCountManager() As ScrollableRowCountManager
    Sub OnScrollableRowCountChanged()
End Interface

Public Interface IGroupByEvaluator
    Function DoesGroupContainRow(ByVal groupByRow As UltraGridGroupByRow, ByVal row As UltraGridRow) As Boolean
End Interface
