Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms

Imports Infragistics.Shared
Imports Infragistics.Win

#Region "RowScrollRegion Class"

<Serializable(), TypeConverter(GetType(RowScrollRegion.RowScrollRegionTypeConverter))> _
Public NotInheritable Class RowScrollRegion
    Inherits ScrollRegionBase
    Implements System.Runtime.Serialization.ISerializable

#Region "Private variables and constructors"

    ''' <summary>
    ''' Scroll offset inside the current scroll position. CloneRegion copies it into the clone,
    ''' the view style adjusts it during a scroll, and OnScrollFinished copies it back to the
    ''' original. HandleCloneScroll invalidates the region when a scroll is cancelled while this
    ''' is non-zero.
    ''' </summary>
    Friend ScrollRowOffset As Int32
    ''' <summary>
    ''' Screen rectangle of the scroll tip shown while the thumb is dragged. It is kept on the
    ''' original region because a fresh clone handles each scroll event. Within one drag it only
    ''' moves left or grows.
    ''' </summary>
    Private m_scrollTipRect As Rectangle
    ''' <summary>
    ''' Anchor item for drag-selection hit testing. GetRowAtPoint searches for rows relative to
    ''' its owning row, so the selection grows away from where it started.
    ''' </summary>
    Private pivotItem As GridItemBase
    Private m_visibleRows As VisibleRowsCollection = Nothing
    ''' <summary>
    ''' Raw top row of the region. It can go stale: a row can be hidden, collapsed or removed.
    ''' The FirstRow getter walks it up to a displayable row before returning it.
    ''' </summary>
    Private firstRowResolved As UltraGridRow = Nothing
    ''' <summary>
    ''' Starts True so the first RebuildVisibleRows call fills the collection. SetDirtyState
    ''' sets it again, and RebuildVisibleRows clears it before filling.
    ''' </summary>
    Private m_destroyVisibleRows As Boolean = True
    ''' <summary>
    ''' Multiplier from a scrollbar value to a layout scroll position in HandleCloneScroll.
    ''' ResetScrollInfo keeps it at 1, so the thumb value maps straight to a position.
    ''' </summary>
    Private scrollOffsetStep As Int32 = 1
    ''' <summary>
    ''' One-shot flag. ProcessScrollCore copies it into the ScrollState and then clears it, so
    ''' only the next scroll after ScrollToEndQuietly runs quietly.
    ''' </summary>
    Private scrollQuietly As Boolean = False
    Private scrollTipVisible As Boolean = False
    Friend BaseScrollIndex As Int32 = 0
    ''' <summary>
    ''' Net count of lines auto-scrolled since the pivot was last set: down adds 1, up subtracts
    ''' 1. GetRowAtPoint uses its sign to place a pivot that has scrolled out of view.
    ''' </summary>
    Private scrollDiff As Int32 = 0
    ''' <summary>
    ''' Re-entrancy guard for RebuildVisibleRows. Filling the rows or resetting the scroll info
    ''' can call back into a rebuild while one is running.
    ''' </summary>
    Private inVerifyVisibleRows As Boolean = False

    ''' <summary>
    ''' Constructor used for regions created inside a collection, such as the new region built
    ''' by Split. The scroll tip starts empty, so the first drag positions it from the cursor.
    ''' </summary>
    Friend Sub New(rowScrollRegions As RowScrollRegionsCollection)
        MyBase.New(rowScrollRegions)
        Me.m_scrollTipRect = Rectangle.Empty
    End Sub

    ''' <summary>
    ''' Public constructor taking only a height. RowScrollRegionTypeConverter builds an
    ''' InstanceDescriptor around it, so designer-generated code can recreate a region from its
    ''' Extent.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never), Browsable(False)> _
    Public Sub New(extent As Int32)
        Me.Extent = extent
        Me.m_scrollTipRect = Rectangle.Empty
    End Sub

    ''' <summary>
    ''' Deserialization constructor. The base class restores the region's serialized state,
    ''' matching SerializeRegion in GetObjectData.
    ''' </summary>
    Friend Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

#End Region 'Private variables and constructors

#Region "ScrollTipRect"

    Friend ReadOnly Property ScrollTipRect() As Rectangle
        Get
            Return Me.m_scrollTipRect
        End Get
    End Property

#End Region 'ScrollTipRect

#Region "CopyFrom"

    ''' <summary>
    ''' Copies size, scrollbar, sizing mode and hidden state from another region. It then
    ''' discards the cached visible rows so they are rebuilt for the new extents. The tag is
    ''' copied only when the source would serialize it.
    ''' </summary>
    Friend Sub CopyFrom(source As RowScrollRegion)
        Me.CopyExtents(Me, source)

        Me.m_destroyVisibleRows = True
        Me.m_visibleRows = Nothing

        If source.ShouldSerializeTag() Then
            Me.tagValue = source.Tag
        End If

    End Sub

#End Region 'CopyFrom

#Region "GetObjectData"

    ''' <summary>
    ''' Explicit ISerializable implementation. It records the assembly name on the
    ''' SerializationInfo and lets the base class write the region fields.
    ''' </summary>
    Private Sub System_Runtime_Serialization_ISerializable_GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        info.AssemblyName = "Infragistics.Win.UltraWinGrid"
        Me.SerializeRegion(info, context)
    End Sub

#End Region 'GetObjectData

#Region "ClonedFrom"

    Friend Shadows ReadOnly Property ClonedFrom() As RowScrollRegion
        Get
            Return CType(MyBase.ClonedFrom, RowScrollRegion)
        End Get
    End Property

#End Region 'ClonedFrom

#Region "ShouldSerialize"

    Public Overrides Function ShouldSerialize() As Boolean
        Return MyBase.ShouldSerialize()
    End Function

    Public Overrides Sub Reset()
        MyBase.Reset()
    End Sub

#End Region 'ShouldSerialize

#Region "IsVerticalScrollbar"

    Protected Overrides ReadOnly Property IsVerticalScrollbar() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region 'IsVerticalScrollbar

#Region "VisibleRows"

    ''' <summary>
    ''' Returns a collection of <see cref="VisibleRow"/> objects.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property VisibleRows() As VisibleRowsCollection
        Get
            ' Created on first access. CloneRegion relies on this: it nulls the field and
            ' reads the property to give each clone its own collection.
            If Me.m_visibleRows Is Nothing Then
                Me.m_visibleRows = New VisibleRowsCollection(Me)
            End If

            Return Me.m_visibleRows
        End Get
    End Property

#End Region 'VisibleRows

#Region "OnVisibleRowPropChanged"

    ''' <summary>
    ''' Decides how much work a visible row's property change needs. Options from cheapest up:
    ''' nothing, repaint one cell, repaint the row, repaint from the row downward plus rebuild
    ''' the rows, or re-lay-out the whole grid element. Properties not listed fall through to
    ''' repainting the row.
    ''' </summary>
    Friend Sub OnVisibleRowPropChanged(visibleRow As VisibleRow, propChange As PropChangeInfo)
        Dim row As UltraGridRow = visibleRow.Row
        Dim rowsDirty As Boolean = False
        Dim layoutDirty As Boolean = False
        Dim formatChanged As Boolean = True
        Dim dirty As Boolean = False
        Dim cellWithChangedTabStop As UltraGridCell = Nothing

        If TypeOf propChange.PropId Is PropertyIds Then
            Select Case CType(propChange.PropId, PropertyIds)

                ' Selection and activation only change the row's look. The selection-control
                ' appearances are marked stale, and the row is invalidated below because
                ' formatChanged stays True.
                Case PropertyIds.Activation, PropertyIds.Selected
                    row.InternalSetSelCtrlAppearancesDirty(True)

                Case PropertyIds.AutoPreviewHidden
                    dirty = True

                ' A Cells change carries a nested Cell change. If its source is not a cell,
                ' nothing is invalidated. If it is a cell, only that cell is repainted further
                ' down. If there is no nested change at all, the whole row is repainted.
                Case PropertyIds.Cells
                    Dim cellsPropChange As PropChangeInfo = propChange.FindPropId(PropertyIds.Cell)
                    If cellsPropChange IsNot Nothing Then
                        cellWithChangedTabStop = TryCast(cellsPropChange.Source, UltraGridCell)

                        If cellWithChangedTabStop Is Nothing Then
                            Return
                        End If

                        ' If the collection was changed because the cell's Tab Stop
                        ' property was changed let's not do anything.
                        If TypeOf cellsPropChange.PropId Is PropertyIds AndAlso _
                            CType(cellsPropChange.PropId, PropertyIds) = PropertyIds.TabStop Then
                            cellWithChangedTabStop = Nothing
                            formatChanged = False
                        End If
                    End If

                ' Both expanding and collapsing change which rows follow. Expanding can add
                ' rows and needs a full grid-element relayout. Collapsing only removes rows
                ' below, so repainting from this row down is enough.
                Case PropertyIds.Expanded
                    rowsDirty = True

                    If row.IsExpanded Then
                        layoutDirty = True
                    Else
                        dirty = True
                    End If

                ' A deleted row shifts every row below it, so the visible rows are rebuilt and
                ' the area from the row down is repainted.
                Case PropertyIds.Delete
                    rowsDirty = True
                    dirty = True

                Case PropertyIds.Hidden
                    dirty = True

                Case PropertyIds.Height, PropertyIds.Width, PropertyIds.RowSpacingAfter, PropertyIds.RowSpacingBefore
                    dirty = True
            End Select
        End If

        ' The rebuild flag is raised before the layout and dirty branches. The early returns
        ' below then leave it set.
        If rowsDirty Then
            Me.SetDirty(True)
        End If

        ' The full relayout path returns at once. Row or cell invalidation would be redundant
        ' after the whole grid element is dirtied.
        If layoutDirty Then
            Me.Layout.DirtyGridElement()
            Me.SetDirty(True)
            Return
        End If

        ' Repaints from the row's top to the bottom of the region, because size or visibility
        ' changes move every row below. Example: region rect Y=100, Height=300 and OrigTop=40
        ' give Y=140, Height=260.
        If dirty Then
            Dim r As Rectangle = New Rectangle(0, 0, 0, 0)
            Me.GetRegionRect(r)
            r.Y += visibleRow.OrigTop
            r.Height -= visibleRow.OrigTop
            Me.InvalidateRect(r)

            Me.Layout.DirtyGridElement()
            Me.SetDirty(True)
            Return
        End If

        ' formatChanged is False only for a cell TabStop change. That change needs no repaint
        ' at all.
        If formatChanged Then
            ' If cellWithChangedTabStop is not null, then the property change 
            ' happened only in that cell so only the cell is invalidated.
            If cellWithChangedTabStop IsNot Nothing Then
                cellWithChangedTabStop.InvalidateItem(Me)
                Return
            End If

            row.InvalidateItem(Me)
        End If

    End Sub

#End Region 'OnVisibleRowPropChanged

#Region "DestroyVisibleRows"

    Friend ReadOnly Property DestroyVisibleRows() As Boolean
        Get
            Return Me.m_destroyVisibleRows
        End Get
    End Property

#End Region 'DestroyVisibleRows

#Region "VerifyCanDisplayRows"

    ''' <summary>
    ''' Reports whether this region can show rows in its current state. Card view in band 0
    ''' shows rows only when group-by rows are present and supported. The scrollbar setting then
    ''' decides: Hide never displays, Show always does, and ShowIfNeeded depends on the first
    ''' row's clipping and IsBottomRowClipped.
    ''' </summary>
    Friend Overrides Function VerifyCanDisplayRows(verifyAllCRs As Boolean) As Boolean
        ' If there are no bands then there is nothing to verify.
        '
        If Me.Layout.Bands.Count < 1 Then
            Return False
        End If

        If Me.Layout.Bands(0).CardView Then
            If Not Me.Layout.Bands(0).HasGroupBySortColumns OrElse Not Me.Layout.Bands(0).Layout.ViewStyleImpl.SupportsGroupByRows Then
                Return False
            End If
        End If

        Dim resolvedScrollbar As Scrollbar = Me.ScrollbarResolved
        Dim canDisplay As Boolean

        Select Case resolvedScrollbar
            Case Infragistics.Win.UltraWinGrid.Scrollbar.Show, _
                Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded

                ' The visible rows must be current before their clipping is tested, so a
                ' pending rebuild is done here.
                If Me.DestroyVisibleRows Then
                    Me.RefreshVisibleRows()
                End If

                If Infragistics.Win.UltraWinGrid.Scrollbar.Show = resolvedScrollbar Then
                    canDisplay = True
                ElseIf Me.VisibleRows.Count < 1 Then
                    canDisplay = False
                Else
                    ' With ShowIfNeeded, the result is True when the first visible row is not
                    ' clipped or IsBottomRowClipped reports False.
                    canDisplay = Not Me.VisibleRows(0).IsClipped() OrElse Not Me.IsBottomRowClipped(verifyAllCRs)
                End If

            Case Infragistics.Win.UltraWinGrid.Scrollbar.Hide
                canDisplay = False

            ' Any other scrollbar setting counts as displayable.
            Case Else
                canDisplay = True
        End Select

        Return canDisplay
    End Function

#End Region 'VerifyCanDisplayRows

#Region "PivotItem"

    ''' <summary>
    ''' Setting a new anchor starts a new drag gesture, so the auto-scroll line count is reset
    ''' as well.
    ''' </summary>
    Public Sub SetPivotItem(gridItem As GridItemBase)
        Me.pivotItem = gridItem
        Me.scrollDiff = 0
    End Sub

#End Region 'PivotItem

#Region "Rect"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overrides ReadOnly Property Rect() As Rectangle
        Get
            ' Takes the layout's data area and replaces its vertical span with this region's.
            ' Offset moves Top to Origin, and Height becomes Extent. Example: DataArea Top 20,
            ' Origin 150, Extent 200 gives Y=150, Height=200.
            Dim dataRect As Rectangle = Me.Layout.DataArea
            dataRect.Height = Me.Extent
            dataRect.Offset(0, Me.Origin - dataRect.Top)

            Return dataRect
        End Get
    End Property

#End Region 'Rect

#Region "Visible rows verification"

    ''' <summary>
    ''' Scrolls to the last row with the quiet flag set for that one scroll. The previous flag
    ''' value is put back afterwards, even if the scroll throws.
    ''' </summary>
    Friend Sub ScrollToEndQuietly()
        Dim wasQuiet As Boolean = Me.scrollQuietly
        Me.scrollQuietly = True

        Try
            Me.ProcessScrollDefault(Me.ScrollBarInfo, ScrollEventType.Last)
        Finally
            Me.scrollQuietly = wasQuiet
        End Try
    End Sub

    Friend Sub RefreshVisibleRows()
        Me.RebuildVisibleRows(True)
    End Sub

    ''' <summary>
    ''' Refills the visible rows through the view style, but only when they were marked for
    ''' destruction. A scrollbar position left pending while no rect was set is applied here.
    ''' resetScroll also re-syncs the scrollbar range and value with the new top row.
    ''' </summary>
    Friend Sub RebuildVisibleRows(resetScroll As Boolean)
        If Me.inVerifyVisibleRows Then
            Return
        End If

        If Me.m_destroyVisibleRows Then
            ' The flag is cleared before filling rather than after. A row change raised during
            ' the fill can then mark the region dirty again without being lost.
            Me.m_destroyVisibleRows = False
            Me.inVerifyVisibleRows = True

            Try
                Me.Layout.ViewStyleImpl.FillVisibleRows(Me)

                If Me.scrollbarPositionDirty Then
                    Me.PositionScrollbar(True)
                End If

                If resetScroll Then
                    Me.ResetScrollInfo()
                End If
            Finally
                Me.inVerifyVisibleRows = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Called when a row is removed, so the region does not keep a removed row on top. It
    ''' prefers the next visible row and falls back to the previous one. If neither exists, the
    ''' old reference stays for the FirstRow getter to resolve.
    ''' </summary>
    Friend Sub ReplaceRemovedTopRow(row As UltraGridRow)
        If Me.firstRowResolved IsNot Nothing AndAlso row Is Me.firstRowResolved Then
            Dim replacement As UltraGridRow = Me.firstRowResolved.GetNextVisibleRow(True)

            If replacement Is Nothing Then
                replacement = Me.firstRowResolved.GetPrevVisibleRow()
            End If

            If replacement IsNot Nothing Then
                Me.firstRowResolved = replacement
            End If
        End If
    End Sub

#End Region 'Visible rows verification

#Region "FirstRow"

    ''' <summary>
    ''' Gets/Sets the first row displayed in the RowScrollRegion.
    ''' </summary>
    Public Property FirstRow() As UltraGridRow
        Get
            ' Walks from the stored row toward the root until it finds a row that is valid,
            ' has every ancestor expanded and is not hidden. The view style can override the
            ' hidden check for the top row.
            While Me.firstRowResolved IsNot Nothing
                Dim rowHidden As Boolean = Me.firstRowResolved.HiddenResolved

                If Me.firstRowResolved Is Nothing Then
                    Exit While
                End If

                If rowHidden AndAlso Me.Layout.ViewStyleImpl IsNot Nothing Then
                    Dim isValid As Boolean = False
                    rowHidden = Me.Layout.ViewStyleImpl.ResolveFirstRowHidden(Me, Me.firstRowResolved, isValid)
                End If

                If Me.firstRowResolved.AllAncestorsExpanded AndAlso Me.firstRowResolved.IsStillValid AndAlso Not rowHidden Then
                    Exit While
                End If

                ' The current row is not displayable so change the
                ' first row to the parent row.
                '
                Me.firstRowResolved = Me.firstRowResolved.ParentRow
            End While

            ' if the FirstRow is null, then set it to the first row in the RowsCollection
            '
            If Me.firstRowResolved Is Nothing Then
                ' When the walk passes the root, or no row was ever set, the first visible row
                ' of the root collection is used.
                Me.firstRowResolved = Me.Layout.Rows.GetFirstVisibleRow()
            End If

            Return Me.firstRowResolved
        End Get
        Set(value As UltraGridRow)

            ' set the firstRowResolved if the value changes
            '
            If value Is Me.firstRowResolved Then
                ' Setting the same row is a no-op, so no edit-mode exit, expansion or repaint
                ' happens.
                Return
            End If

            ' A row from another layout is rejected, because its scroll positions mean nothing
            ' in this layout.
            If value IsNot Nothing AndAlso value.Band.Layout IsNot Me.Layout Then
                Throw New System.ArgumentException(SR.GetString("LE_ArgumentException_247"))
            End If

            ' Make sure that the active cell's edit has no invalid value.
            '
            If Me.Layout IsNot Nothing AndAlso _
                Me.Layout.Grid IsNot Nothing AndAlso _
                Me.Layout.Grid.TempActiveRow IsNot Nothing AndAlso _
                Me.Layout.Grid.ActiveRow IsNot Me.Layout.Grid.TempActiveRow Then

                ' A pending active-row change is finished before scrolling by leaving edit
                ' mode. That way the edited value is validated while the row is still on
                ' screen.
                Me.Layout.Grid.ExitEditModeHelper(Nothing, Nothing)
            End If

            Me.firstRowResolved = value

            If Me.firstRowResolved IsNot Nothing Then
                ' Ancestors are expanded so the getter does not immediately walk the new top
                ' row back up to a collapsed parent.
                Me.firstRowResolved.ExpandAncestors()
            End If

            ' The visible rows are rebuilt and the region repainted on the next layout pass.
            Me.MarkDirty()
            Me.VisibleRows.Dirty = True
            Me.InvalidateRegion()
        End Set
    End Property

#End Region 'FirstRow

#Region "GetPivotItem"

    Friend Function GetPivotItem() As GridItemBase
        Return Me.pivotItem
    End Function

#End Region 'GetPivotItem

#Region "Height"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Height() As Int32
        Get
            Return Me.GetClampedHeight()
        End Get
        Set(value As Int32)
            If value <> Me.Extent Then
                Me.Extent = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Extent cut off at the bottom of the data area, never below 0. Example: Extent
    ''' 500, Origin 100 and data-area bottom 450 give 350. For display or print layouts with no
    ''' client area yet, the result is 0. Other layouts return Extent unclipped.
    ''' </summary>
    Friend Function GetClampedHeight() As Int32
        Dim height As Int32 = Me.Extent

        If height > 0 Then
            If Me.Layout.IsDisplayLayout OrElse Me.Layout.IsPrintLayout Then
                Dim tmp As UIElement = Me.Layout.GetMostRecentClientArea(False)

                If tmp IsNot Nothing Then
                    tmp = tmp.GetDescendant(GetType(DataAreaUIElement))

                    If tmp IsNot Nothing Then
                        Dim clipRect As Rectangle = tmp.RectInsideBorders
                        If height > clipRect.Bottom - Me.Origin Then
                            height = clipRect.Bottom - Me.Origin
                        End If
                    End If
                Else
                    height = 0
                End If
            End If
        End If

        If height < 0 Then
            height = 0
        End If

        Return height
    End Function

#End Region 'Height

#Region "Width"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Width() As Int32
        Get
            ' Width is the overlap of the layout's client rect with the inside of the data
            ' area's borders. Without a data area, the client rect width is used alone.
            Dim clipRect As Rectangle = Me.Layout.ClientRect
            Dim tmp As UIElement = Me.Layout.GetMostRecentClientArea(True)

            If tmp IsNot Nothing Then
                tmp = tmp.GetDescendant(GetType(DataAreaUIElement))

                If tmp IsNot Nothing Then
                    clipRect = Rectangle.Intersect(clipRect, tmp.RectInsideBorders)
                End If
            End If

            Dim clipWidth As Int32 = clipRect.Width

            ' make sure that some non-negative value is returned
            If clipWidth < 0 Then
                clipWidth = 0
            End If

            Return clipWidth
        End Get
    End Property

#End Region 'Width

#Region "Scroll"

    Public Sub Scroll(action As RowScrollAction)
        If Me.IsClone Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_248"))
        End If

        ' Maps each public scroll action onto the matching scrollbar event type, so
        ' programmatic scrolls run through the same path as user scrolls.
        Dim type As ScrollEventType = ScrollEventType.SmallDecrement
        Select Case action

            Case RowScrollAction.LineUp
                type = ScrollEventType.SmallDecrement

            Case RowScrollAction.LineDown
                type = ScrollEventType.SmallIncrement

            Case RowScrollAction.PageUp
                type = ScrollEventType.LargeDecrement

            Case RowScrollAction.PageDown
                type = ScrollEventType.LargeIncrement

            Case RowScrollAction.Top
                type = ScrollEventType.First

            Case RowScrollAction.Bottom
                type = ScrollEventType.Last

            Case Else
                Throw New InvalidEnumArgumentException()

        End Select

        ' Scroll.
        Me.ProcessScrollDefault(Me.ScrollBarInfo, type)

        ' The scroll is marked finished so the next scroll does not continue this one as a
        ' drag or repeat.
        Me.LastScrollEventType = ScrollEventType.EndScroll
    End Sub

#End Region 'Scroll

#Region "ScrollCellIntoView"

    Public Sub ScrollCellIntoView(cell As UltraGridCell, colScrollRegion As ColScrollRegion)
        If cell.Hidden Then
            Return
        End If

        ' The column region is resolved up front, so both card scrolling and column scrolling
        ' use the same region.
        Dim csr As ColScrollRegion = Me.Layout.GetMostRecentColScrollRegion(colScrollRegion)

        ' First scroll the row into view
        Me.ScrollRowIntoView(cell.Row)

        ' For cards the row scroll already brought the card area into view. The card is then
        ' scrolled horizontally inside its collection instead of scrolling to a column.
        If cell.Row.IsCard Then
            cell.Row.ParentCollection.ScrollCardIntoView(cell.Row, csr)
            Return
        End If

        ' Lastly scroll the col into view
        csr.ScrollColIntoView(cell.Column)
    End Sub

#End Region 'ScrollCellIntoView

#Region "SafeExtent"

    ' Same as Extent except it exercises the lazy initialization
    ' of the layout if the extent is 0.
    Friend ReadOnly Property SafeExtent() As Int32
        Get
            If 0 = Me.Extent Then
                Me.Layout.GetMostRecentClientArea(False)
            End If

            Return Me.Extent
        End Get
    End Property

    ''' <summary>
    ''' Only a height change marks the visible rows for a rebuild, because that changes how many
    ''' rows fit. Moving the origin alone keeps the row list.
    ''' </summary>
    Friend Overrides Sub SetOriginAndExtent(origin As Int32, extent As Int32)
        Dim extentChanged As Boolean = Me.Extent <> extent

        MyBase.SetOriginAndExtent(origin, extent)

        ' If the scroll region height changed then dirty the visible rows.
        If extentChanged Then
            Me.MarkDirty()
        End If

    End Sub

#End Region 'SafeExtent

#Region "SafeOrigin"

    ' Same as Origin except it exercises the lazy initialization
    ' of the layout if the extent is 0.
    '
    Private ReadOnly Property SafeOrigin() As Int32
        Get
            If 0 = Me.Extent Then
                Me.Layout.GetMostRecentClientArea(False)
            End If

            Return Me.Origin
        End Get
    End Property

#End Region

#Region "ClippedExtent"

    Friend ReadOnly Property ClippedExtent() As Int32
        Get
            ' Same clipping as GetClampedHeight, applied only to display layouts, on top of
            ' the lazily initialised extent. A missing data area gives 0, and the result is
            ' never negative.
            Dim extent As Int32 = Me.SafeExtent

            If extent > 0 AndAlso Me.Layout.IsDisplayLayout Then
                Dim areaElement As UIElement = Me.Layout.GetMostRecentClientArea(False)

                If areaElement IsNot Nothing Then
                    areaElement = areaElement.GetDescendant(GetType(DataAreaUIElement))

                    If areaElement IsNot Nothing Then
                        Dim clipRect As Rectangle = areaElement.RectInsideBorders
                        If extent > clipRect.Bottom - Me.SafeOrigin Then
                            extent = clipRect.Bottom - Me.Origin
                        End If
                    Else
                        extent = 0
                    End If
                End If
            End If

            If extent < 0 Then
                extent = 0
            End If

            Return extent
        End Get
    End Property

#End Region

#Region "Index"

    <MergableProperty(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Int32
        Get
            ' Returns -1 for a region that belongs to no collection, such as one built with
            ' the public extent constructor.
            If Me.collection Is Nothing Then
                Return -1
            End If

            Return CType(Me.collection, RowScrollRegionsCollection).IndexOf(Me)
        End Get
    End Property

#End Region 'Index

#Region "Split"

    Public Function Split() As RowScrollRegion
        Return Me.Split(0)
    End Function

    Public Function Split(extent As Int32) As RowScrollRegion
        ' Splitting only works on a full grid control, because the new region is announced
        ' through its BeforeRowRegionSplit event.
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

        If grid Is Nothing Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_51"))
        End If

        If Me.SizingMode = Infragistics.Win.UltraWinGrid.SizingMode.Fixed Then
            Throw New NotSupportedException(SR.GetString("LE_NotSupportedException_52"))
        End If

        ' A clone cannot be split. It is a temporary copy used for a single scroll.
        If Me.ClonedFrom IsNot Nothing Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_249"))
        End If

        If extent < 0 Then
            Throw New ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_250"))
        End If

        ' Verify that another scroll region can be split out
        If Me.Layout.MaxRowScrollRegions > 0 AndAlso _
            Me.Layout.RowScrollRegions.Count >= Me.Layout.MaxRowScrollRegions Then

            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_251"))
        End If

        ' The scroll regions need to be verified so that the following calculations use
        ' a valid extent.
        '
        Me.Layout.VerifyRowScrollRegions(True, True)

        ' Room checks use the clipped extent, so the split never places a region in the
        ' clipped-off part.
        Dim visibleExtent As Int32 = Me.ClippedExtent
        Dim requestedExtent As Int32 = extent
        Dim splitbarExtent As Int32 = Me.Layout.SplitterBarWidth

        ' Verify that there is enough room or a non-zero extent for the existing scrollregion before
        ' adjusting the origins and extents
        If (extent > 0) AndAlso (visibleExtent < (requestedExtent + splitbarExtent)) Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_56"))
        End If

        ' A zero extent, or one that would leave only a splitter bar, splits 50/50. Example:
        ' visible 400, bar 4, extent 0 gives (396)\2 = 198 for this region and 400-202 = 198
        ' for the new one. Extent 100 gives 100 for the new region and 400-104 = 296 here.
        ' Extent 397 throws earlier because 400 < 401.
        Dim orgifExtent As Int32
        If (requestedExtent <= 0) OrElse ((visibleExtent - requestedExtent) <= splitbarExtent) Then
            ' If the passed in extent is <= 0 or only leaves enough room for a 
            ' splitter bar then use the default sizing of 50/50
            orgifExtent = visibleExtent
            ' Integer division gives any odd pixel to the new region through the subtraction
            ' on the next line.
            visibleExtent = (visibleExtent - splitbarExtent) \ 2
            requestedExtent = orgifExtent - (visibleExtent + splitbarExtent)

        ElseIf requestedExtent < visibleExtent Then
            ' Calculate the new extent and origin for the existing/current scrollregion
            visibleExtent = visibleExtent - (requestedExtent + splitbarExtent)

        Else
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_56"))
        End If

        ' Verify that each scrollregion calculated above has a non-zero extent
        If visibleExtent <= 0 OrElse requestedExtent <= 0 Then
            ' A very small region can still compute zero or less for one side, for example
            ' when the visible extent is at most the splitter width.
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_57"))
        End If

        ' Before creating the new rowscrollregion and adding it to the collection
        ' get the current index of the existing row scroll region in the collection.
        Dim existingRowScrollRegionIndex As Int32 = Me.Index

        ' Create a new scrollregion and set the origin and extents
        Dim newRowScrollRegion As RowScrollRegion = New RowScrollRegion(CType(Me.collection, RowScrollRegionsCollection))
        ' The new region takes the top part, starting at this region's current origin.
        newRowScrollRegion.SetOriginAndExtent(Me.Origin, requestedExtent)

        Dim e As BeforeRowRegionSplitEventArgs = New BeforeRowRegionSplitEventArgs(Me, newRowScrollRegion)
        ' The event handler sees the proposed new region before anything moves. Cancelling
        ' leaves this region and the collection unchanged and returns Nothing.
        grid.RaiseGridEvent(GridEventIds.BeforeRowRegionSplit, e)

        If e.Cancel Then
            Return Nothing
        End If

        ' Now set the origin and extent of the existing row scroll region
        Me.SetOriginAndExtent(Me.Origin + requestedExtent + splitbarExtent, visibleExtent)

        Me.Layout.RowScrollRegions.InsertInternal(newRowScrollRegion, existingRowScrollRegionIndex)

        ' Finally dirty the grid element to ensure the changes made appear
        Me.Layout.DirtyGridElement()

        MyBase.NotifyPropChange(PropertyIds.Width)

        Return newRowScrollRegion
    End Function

#End Region

#Region "GetUIElement"

    ''' <summary>
    ''' Finds the UI element where this row region crosses the given column region. It searches
    ''' the most recent client area for an element whose context holds both regions. The result
    ''' is Nothing if no such element exists.
    ''' </summary>
    Public Function GetUIElement(csr As ColScrollRegion) As RowColRegionIntersectionUIElement

        ' Get the UIElement that represents the client area
        Dim element As UIElement = Me.Layout.GetMostRecentClientArea(True)

        Dim region As ColScrollRegion = Me.Layout.GetMostRecentColScrollRegion(csr)

        Dim contexts As Object() = New Object(1) {}
        contexts(0) = region
        contexts(1) = Me

        element = element.GetDescendant(GetType(RowColRegionIntersectionUIElement), contexts)

        Return CType(element, RowColRegionIntersectionUIElement)
    End Function

#End Region 'GetUIElement

#Region "Top"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Top() As Int32
        Get
            ' When the layout is lazy initialized we need to verify the origins and extents.
            Return Me.SafeOrigin
        End Get
    End Property

#End Region 'Top

#Region "GetVisibleExtent"

    ''' <summary>
    ''' Height available for rows in this region. A clone defers to its original. When this is
    ''' the bottom region and the column region needs a horizontal scrollbar, that bar's height
    ''' is taken off, with a floor of 0.
    ''' </summary>
    Friend Function GetVisibleExtent(csr As ColScrollRegion) As Int32
        ' If this is a cloned scroll region then pass the call to the ClonedFrom region.
        '
        If Me.IsClone Then
            Return Me.ClonedFrom.GetVisibleExtent(csr)
        End If

        If csr Is Nothing Then
            csr = Me.Layout.GetMostRecentColScrollRegion(True)
        End If

        If csr Is Nothing Then
            Throw New InvalidOperationException(SR.GetString("LE_InvalidOperationException_252"))
        End If

        Dim scrollRect As Int32 = Me.ClippedExtent

        If Me.IsLastVisibleRegion AndAlso csr.RequiresRegeneration() Then
            scrollRect -= SystemInformation.HorizontalScrollBarHeight
            If scrollRect < 0 Then
                scrollRect = 0
            End If
        End If

        Return scrollRect
    End Function

#End Region 'GetVisibleExtent

#Region "ScrollRowIntoView"

    Public Sub ScrollRowIntoView(row As UltraGridRow)
        Me.ScrollRowIntoViewCore(row, True)
    End Sub

    ''' <summary>
    ''' Refreshes the rows, then scrolls one line at a time while the row is visible but cut off
    ''' at the bottom. If the row is not visible, it becomes the top row. Hidden rows are
    ''' ignored, and cards go through their collection's card scrolling.
    ''' </summary>
    Friend Sub ScrollRowIntoViewCore(row As UltraGridRow, exitEditMode As Boolean)
        Me.RefreshVisibleRows()

        ' Get the FirstRow so we can check if it changes when we verify the
        ' visible rows.
        Dim originalFirstRow As UltraGridRow = Me.FirstRow

        If row.Layout IsNot Me.Layout Then
            Throw New ArgumentException(SR.GetString("LE_ArgumentException_253"))
        End If

        If row.HiddenResolved Then
            Return
        End If

        If row.IsCard Then
            row.ParentCollection.ScrollCardIntoView(row, Me)
            Return
        End If

        Dim visRow As VisibleRow
        Dim visibleExtent As Int32 = Me.GetVisibleExtent(Me.Layout.GetMostRecentColScrollRegion(False))

        ' With no visible height nothing can be measured, so the row is simply made the top
        ' row and a rebuild is requested.
        If visibleExtent = 0 Then
            Me.SetTopRowCore(row, False)
            Me.SetDirty(True)
            Return
        End If

        Dim scrolled As Boolean
        Do
            scrolled = False

            ' The view style rebuilds the visible rows on every pass, so each check uses
            ' positions after the last line scroll.
            Me.Layout.ViewStyleImpl.InitializeVisibleRowsCollection(Me)

            Dim visibleRowCount As Int32 = Me.VisibleRows.Count
            For i As Int32 = 0 To visibleRowCount - 1
                visRow = Me.VisibleRows(i)

                If visRow.Row Is row Then
                    If Me.VisibleRows(0) Is visRow Then
                        Return
                    End If

                    ' The row fits when its origin plus its full height stays within the
                    ' visible extent. Example: origin 250, height 40, extent 300 fits. Origin
                    ' 270 would need a scroll.
                    If visRow.GetOrigin() + row.TotalHeight <= visibleExtent Then
                        Return
                    End If

                    ' If the one-line scroll fails or is cancelled, the method gives up rather
                    ' than loop forever.
                    If Me.ProcessScrollCore(Me.ScrollBarInfo, ScrollEventType.SmallIncrement, exitEditMode, False) Then
                        Me.LastScrollEventType = ScrollEventType.EndScroll

                        ' go back to the begining of the loop to make sure we
                        ' always use an up to date VisibleRows collection
                        scrolled = True
                        Exit For
                    End If

                    Return
                End If
            Next
        Loop While scrolled

        ' The row was not visible, so it jumps to the top. The rows are rebuilt at once
        ' without resetting the scrollbar, so the check below can inspect them.
        Me.SetTopRowCore(row, False)
        Me.MarkDirty()
        Me.RebuildVisibleRows(False)

        ' If the old top row is now second, the target sat just above it. The old top is
        ' restored and the region scrolls up one line, which looks like a single-line scroll
        ' instead of a jump.
        If Me.VisibleRows.Count > 1 AndAlso originalFirstRow Is Me.VisibleRows(1).Row Then
            Me.SetTopRowCore(originalFirstRow, False)
            Me.MarkDirty()
            Me.RebuildVisibleRows(False)
            Me.ProcessScrollCore(Me.ScrollBarInfo, ScrollEventType.SmallDecrement, exitEditMode, False)
            Return
        End If

        ' The region is repainted, the scrollbar synced to the new top row, and the grid
        ' painted at once.
        Me.InvalidateRegion()
        Me.ResetScrollInfo()
        Me.Layout.Grid.Update()
    End Sub

#End Region 'ScrollRowIntoView

#Region "EnsureRowVisible"

    Friend Sub EnsureRowVisible(row As UltraGridRow, exitEditMode As Boolean)
        Me.EnsureRowVisibleCore(row, exitEditMode, True)
    End Sub

    ''' <summary>
    ''' Makes sure a row already in view is not cut off at the bottom. A card counts as found
    ''' when any visible row shares its parent collection. Its height is the band's card height
    ''' or the row's own card height. Rows not in view become the top row.
    ''' </summary>
    Friend Sub EnsureRowVisibleCore(row As UltraGridRow, exitEditMode As Boolean, useBandCardHeight As Boolean)
        Dim visibleRowCount As Int32 = Me.VisibleRows.Count
        Dim rowHeight As Int32 = 0
        Dim hiddenPart As Int32 = 0
        Dim foundRow As Boolean = False
        Dim visRow As VisibleRow
        Dim visibleExtent As Int32 = Me.GetVisibleExtent(Me.Layout.GetMostRecentColScrollRegion(False))
        Dim i As Int32
        Dim partialHeight As Int32

        ' Only the first match matters, because the loop exits as soon as a row is found.
        For i = 0 To visibleRowCount - 1
            visRow = Me.VisibleRows(i)

            If row.IsCard Then
                If row.ParentCollection Is visRow.Row.ParentCollection Then
                    foundRow = True

                    If Not useBandCardHeight Then
                        rowHeight = row.CardHeight
                    Else
                        rowHeight = visRow.Band.GetHeight(1)
                    End If
                End If
            ElseIf visRow.Row Is row Then
                foundRow = True
                rowHeight = row.TotalHeight
            End If

            If foundRow Then
                ' A row at the top, or at tier 0, is treated as fully visible and left alone.
                If i = 0 OrElse visRow.Tier = 0 Then
                    Return
                End If

                ' Works out how much of the row is hidden. Example: visible extent 300,
                ' cascaded height above 260 and row height 60 give 40 shown and 20 hidden.
                partialHeight = visibleExtent - visRow.CardVisibleRowCascadedHeight(True)

                If partialHeight >= rowHeight Then
                    Exit For
                End If

                hiddenPart = rowHeight - partialHeight
                Exit For
            End If
        Next

        ' The row is not in view, so edit mode ends first if asked. The row is then made the
        ' top row and the rows rebuilt.
        If Not foundRow Then
            If exitEditMode AndAlso Me.Layout.ActiveCell IsNot Nothing Then
                Me.Layout.ActiveCell.ExitEditMode()
            End If

            Me.SetTopRowCore(row, True)
            Me.MarkDirty()
            Return
        End If

        If hiddenPart < 1 Then
            Return
        End If

        If exitEditMode AndAlso Me.Layout.ActiveCell IsNot Nothing Then
            Me.Layout.ActiveCell.ExitEditMode()
        End If

        ' Finds the first row after the top whose scrollable height covers the hidden part
        ' plus the view style's minimum scroll amount, or reaches the target itself.
        Dim minimumExtent As Int32 = Me.Layout.ViewStyleImpl.GetMinimumScrollExtent()

        foundRow = False
        For j As Int32 = 1 To visibleRowCount - 1
            visRow = Me.VisibleRows(j)

            If row.IsCard Then
                If row.ParentCollection Is visRow.Row.ParentCollection Then
                    foundRow = True
                End If
            ElseIf visRow.Row Is row Then
                foundRow = True
            End If

            If foundRow OrElse visRow.GetScrollableHeight() >= hiddenPart + minimumExtent Then
                ' Tiers below 2 scroll one line through the normal scroll path. Deeper tiers
                ' make that row the top directly.
                If visRow.Tier < 2 Then
                    If Me.ProcessScrollCore(Me.ScrollBarInfo, ScrollEventType.SmallIncrement, exitEditMode, False) Then
                        Me.LastScrollEventType = ScrollEventType.EndScroll
                        Return
                    End If
                Else
                    Me.SetTopRowCore(visRow.Row, True)
                    Me.MarkDirty()
                End If

                Return
            End If
        Next
    End Sub

#End Region 'EnsureRowVisible

#Region "Dirty"

    Friend Sub MarkDirty()
        Me.SetDirtyState(True, False)
    End Sub

    Friend Sub SetDirty(destroyRows As Boolean)
        Me.SetDirtyState(destroyRows, False)
    End Sub

    ''' <summary>
    ''' Requests a visible-row rebuild and dirties the grid element without forcing layout.
    ''' Passing False for destroyRows clears a pending rebuild rather than leaving it.
    ''' resetFirstRow also clears the pivot and top row, so FirstRow falls back to the first
    ''' visible row.
    ''' </summary>
    Friend Sub SetDirtyState(destroyRows As Boolean, resetFirstRow As Boolean)
        If Me.Layout IsNot Nothing Then
            Me.Layout.DirtyGridElement(False, False)
        End If

        Me.m_destroyVisibleRows = destroyRows

        If resetFirstRow Then
            Me.SetPivotItem(Nothing)
            Me.SetTopRow(Nothing)
        End If
    End Sub

#End Region 'Dirty

#Region "GetRegionRect"

    Private Sub GetRegionRect(ByRef rect As Rectangle)
        Me.GetRegionRect(rect, Nothing, True, False)
    End Sub

    Private Sub GetRegionRect(ByRef rect As Rectangle, csr As ColScrollRegion)
        Me.GetRegionRect(rect, csr, True, False)
    End Sub

    Private Sub GetRegionRect(ByRef rect As Rectangle, csr As ColScrollRegion, adjust As Boolean)
        Me.GetRegionRect(rect, csr, adjust, False)
    End Sub

    ''' <summary>
    ''' Builds this region's client rectangle and returns it through rect. A clone uses its
    ''' original's default rectangle. The width comes from the column region when given, else
    ''' from the data area, else from the first through last visible column regions. Scrollbars
    ''' are subtracted, and adjust clips to the client area.
    ''' </summary>
    Private Sub GetRegionRect(ByRef rect As Rectangle, csr As ColScrollRegion, adjust As Boolean, clip As Boolean)
        If Me.ClonedFrom IsNot Nothing Then
            Me.ClonedFrom.GetRegionRect(rect)
            Return
        End If

        Dim clipRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Dim dataArea As UIElement = Nothing
        Dim clientArea As UIElement = Me.Layout.GetMostRecentClientArea(False)

        If clientArea IsNot Nothing Then
            dataArea = clientArea.GetDescendant(GetType(DataAreaUIElement))

            If dataArea IsNot Nothing Then
                clipRect = dataArea.RectInsideBorders
            End If
        End If

        If csr IsNot Nothing Then
            rect.X = csr.Origin
            rect.Width = csr.Extent
        ElseIf dataArea IsNot Nothing Then
            rect = dataArea.Rect
        Else
            rect.X = Me.Layout.GetColScrollRegions(False).GetFirstVisibleRegion(Nothing, False).Origin
            Dim lastRegion As ColScrollRegion = CType(Me.Layout.GetColScrollRegions(False).LastVisibleRegion, ColScrollRegion)
            rect.Width = lastRegion.Origin + lastRegion.Extent - rect.X
        End If

        ' The vertical span is always the region's own origin and extent, whichever source
        ' gave the width.
        rect.Y = Me.Origin
        rect.Height = Me.Extent

        If clip AndAlso dataArea IsNot Nothing Then
            rect = Rectangle.Intersect(rect, clipRect)
        End If

        ' Room is reserved for the column region's horizontal scrollbar and this region's
        ' vertical scrollbar when their RequiresRegeneration checks report True.
        If csr IsNot Nothing AndAlso csr.RequiresRegeneration() Then
            rect.Height -= SystemInformation.HorizontalScrollBarHeight
        End If

        If Me.RequiresRegeneration() Then
            rect.Width -= SystemInformation.VerticalScrollBarWidth
        End If

        If adjust Then
            Me.Layout.ClipToClientArea(rect, True)
        End If
    End Sub

#End Region 'GetRegionRect

#Region "HandleCloneScroll"

    ''' <summary>
    ''' Runs one scroll event on a clone made by ProcessScrollCore. The view style or the
    ''' thumb-to-row mapping moves the clone's top row. OnScrollFinished then tries to commit
    ''' the result to the original. Returns True only when committed, and False on originals.
    ''' </summary>
    Friend Function HandleCloneScroll(scrollType As ScrollEventType, ByRef state As ScrollState) As Boolean
        If Not Me.IsClone Then
            Return False
        End If

        Dim viewStyle As ScrollViewStyle = Me.Layout.ViewStyleImpl
        If viewStyle Is Nothing Then
            Return False
        End If

        Dim scrollPosition As Int32
        Dim row As UltraGridRow
        Dim maxPosition As Int32

        Select Case scrollType
            Case ScrollEventType.ThumbTrack
                maxPosition = Me.Layout.RowScrollRange - 1
                ' Converts the thumb value to a layout scroll position, capped at the last
                ' position. Example: with a step of 1 and RowScrollRange 100, a value of 120
                ' becomes 99.
                scrollPosition = state.NewValue * Me.scrollOffsetStep

                If scrollPosition > maxPosition Then
                    scrollPosition = maxPosition
                End If

                ' The row under the thumb supplies the scroll tip, even when the top row
                ' itself only changes on release.
                row = Me.Layout.GetRowAtScrollPosition(scrollPosition)

                If row IsNot Nothing AndAlso row.Band.ScrollTipsEnabled Then
                    Dim toolTip As Infragistics.Win.ToolTip = Me.Layout.Grid.TooltipTool

                    If toolTip IsNot Nothing Then
                        ' The tip is placed against the original's scrollbar widened by one
                        ' scrollbar width on each side, in screen coordinates.
                        Dim trackRect As Rectangle = Me.ClonedFrom.ScrollbarRect
                        trackRect.X -= SystemInformation.VerticalScrollBarWidth
                        trackRect.Width += 2 * SystemInformation.VerticalScrollBarWidth
                        trackRect = Me.Layout.Grid.RectangleToScreen(trackRect)

                        Dim cursorPos As Point = System.Windows.Forms.Cursor.Position

                        ' The tip's position is fixed when a drag starts, at the cursor height
                        ' but not above the track. Later moves only shift it left or grow it.
                        If Not Me.ClonedFrom.scrollTipVisible Then
                            Dim tipRect As Rectangle = Me.ClonedFrom.m_scrollTipRect
                            tipRect.X = trackRect.X
                            tipRect.Y = Math.Max(cursorPos.Y, trackRect.Y)
                            tipRect.Size = Size.Empty
                            Me.ClonedFrom.m_scrollTipRect = tipRect
                            Me.ClonedFrom.scrollTipVisible = True
                        End If

                        Dim tipTextIndex As Int32 = 0
                        Dim tipText As String = row.GetScrollTipText(tipTextIndex)

                        If tipText IsNot Nothing AndAlso tipText.Length > 0 Then
                            toolTip.SetMargin(3, 3, 0, 0)
                            toolTip.ToolTipText = tipText

                            Dim requiredSize As Size = toolTip.CalcRequiredSize()

                            ' A tip that would overlap the track is moved left so its right
                            ' edge meets the track's left edge. Example: X equal to the track
                            ' left with required width 120 is moved to 120 pixels left of the
                            ' track.
                            If Me.ClonedFrom.ScrollTipRect.X + requiredSize.Width > trackRect.Left Then
                                Dim shiftedRect As Rectangle = Me.ClonedFrom.m_scrollTipRect
                                shiftedRect.Offset(-(shiftedRect.X + requiredSize.Width - trackRect.Left), 0)
                                Me.ClonedFrom.m_scrollTipRect = shiftedRect
                            End If

                            ' The tip only grows during a drag, so its size does not flicker
                            ' as row texts change.
                            If Me.ClonedFrom.ScrollTipRect.Width < requiredSize.Width Then
                                Dim widenedRect As Rectangle = Me.ClonedFrom.m_scrollTipRect
                                widenedRect.Width = requiredSize.Width
                                Me.ClonedFrom.m_scrollTipRect = widenedRect
                            End If

                            If Me.ClonedFrom.ScrollTipRect.Height < requiredSize.Height Then
                                Dim tallerRect As Rectangle = Me.ClonedFrom.m_scrollTipRect
                                tallerRect.Height = requiredSize.Height
                                Me.ClonedFrom.m_scrollTipRect = tallerRect
                            End If

                            toolTip.AutoPopDelay = 0
                            toolTip.Font = Me.Layout.Grid.Font

                            ' The tooltip is shown again only when hidden or too small for the
                            ' rect, which avoids re-showing on every thumb move.
                            If Not toolTip.Control.Visible OrElse Not toolTip.Control.Bounds.Contains(Me.ClonedFrom.m_scrollTipRect) Then
                                toolTip.Show(Me.ClonedFrom.m_scrollTipRect, 0, True, True, True, trackRect, True, False)
                            End If
                        End If
                    End If
                End If

                ' Unless the layout scrolls immediately, thumb tracking only updates the tip.
                ' The top row changes when ThumbPosition arrives on release.
                If ScrollStyle.Immediate <> Me.Layout.ScrollStyle Then
                    Return False
                End If

                If scrollPosition > maxPosition Then
                    scrollPosition = maxPosition
                End If

                ' The top row is set directly from the thumb position, so the whole region is
                ' invalidated and no pixel scroll delta is reported.
                row = Me.Layout.GetRowAtScrollPosition(scrollPosition)
                Me.SetTopRow(row)
                Me.ClonedFrom.SetDirty(True)
                state.InvalidateAll = True
                state.ScrollDelta = 0

            Case ScrollEventType.ThumbPosition
                maxPosition = Me.Layout.RowScrollRange - 1
                scrollPosition = state.NewValue * Me.scrollOffsetStep

                If scrollPosition > maxPosition Then
                    scrollPosition = maxPosition
                End If

                row = Me.Layout.GetRowAtScrollPosition(scrollPosition)
                Me.SetTopRow(row)
                Me.ClonedFrom.SetDirty(True)
                state.InvalidateAll = True
                state.ScrollDelta = 0

            ' The drag has ended, so the tip is hidden and the usual end-of-scroll handling
            ' runs.
            Case ScrollEventType.EndScroll
                If Me.ClonedFrom.scrollTipVisible Then
                    Me.ClonedFrom.scrollTipVisible = False

                    Dim tipToHide As Infragistics.Win.ToolTip = Me.Layout.Grid.TooltipTool
                    If tipToHide IsNot Nothing Then
                        tipToHide.Hide()
                    End If
                End If

                viewStyle.ProcessScroll(state)

            Case Else
                viewStyle.ProcessScroll(state)
        End Select

        ' A scroll that was not committed does not change the original's rows, but it may have
        ' moved the offset. In that case the original's region is invalidated and the view
        ' style adjusts the offset.
        If Not Me.OnScrollFinished(False) Then
            If Me.ScrollRowOffset <> 0 Then
                Dim invalidRect As Rectangle = New Rectangle(0, 0, 0, 0)
                Me.ClonedFrom.GetRegionRect(invalidRect, Nothing, False)
                viewStyle.AdjustScrollOffset(state)

                If Me.Layout.Grid IsNot Nothing Then
                    Me.Layout.Grid.ControlForGridDisplay.Invalidate(invalidRect, False)
                End If
            End If

            Return False
        End If

        Return True
    End Function

#End Region 'HandleCloneScroll

#Region "ProcessScrollCore"

    ''' <summary>
    ''' Scrolls this region by one scroll event. A clone does the work, then the original is
    ''' repainted: rows still valid on screen are moved in pixels and only the exposed strip is
    ''' invalidated, or the whole region is invalidated. Returns False when edit mode cannot be
    ''' left, the clone fails, or the scroll is cancelled.
    ''' </summary>
    Friend Overrides Function ProcessScrollCore(scrollInfo As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo, scrollType As ScrollEventType, exitEditMode As Boolean, invalidateAll As Boolean) As Boolean
        If Me.Layout.ActiveCell IsNot Nothing Then
            If exitEditMode Then
                Me.Layout.ActiveCell.ExitEditMode()

                ' If the cell stays in edit mode, the scrollbar gesture is cancelled. This
                ' keeps the editor from separating from its cell.
                If Me.Layout.ActiveCell IsNot Nothing AndAlso Me.Layout.ActiveCell.IsInEditMode Then
                    scrollInfo.CancelScroll(True)
                    Return False
                End If
            End If
        End If

        Dim clone As RowScrollRegion = Me.CloneRegion()
        If clone Is Nothing Then
            Return False
        End If

        Dim isUpdating As Boolean = Me.Layout IsNot Nothing AndAlso Me.Layout.Grid IsNot Nothing AndAlso Me.Layout.Grid.IsUpdating

        ' Pending paints are flushed first so the pixel scroll below copies current screen
        ' content.
        If Not isUpdating AndAlso Me.Layout.Grid IsNot Nothing AndAlso Me.Layout.Grid.Created Then
            Me.Layout.Grid.ControlForGridDisplay.Update()
        End If

        ' Compared after the scroll to decide whether AfterRowRegionScroll fires.
        Dim originalFirstRow As UltraGridRow = Me.firstRowResolved

        Dim regionRect As Rectangle = New Rectangle(0, 0, 0, 0)
        ' A clipped rect without client-area adjustment bounds both the pixel copy and the
        ' invalidation.
        Me.GetRegionRect(regionRect, Nothing, False, True)

        ' Card overflow is checked before and after the scroll. Overflowing card areas cannot
        ' be moved by pixel copy, so the region is repainted instead.
        Dim cardOverflow As Boolean = Me.HasCardOverflow(True)

        Dim state As ScrollState = New ScrollState(scrollType, clone, Me.ScrollBarInfo.Value, Me.ScrollBarInfo.Minimum, Me.ScrollBarInfo.Maximum, regionRect)
        ' The quiet flag is consumed here, so it never affects a later scroll.
        state.Quiet = Me.scrollQuietly
        Me.scrollQuietly = False

        Dim scrolled As Boolean = clone.HandleCloneScroll(scrollType, state)
        If Not scrolled Then
            Return False
        End If

        ' The scrollbar is synced with the committed top row before repainting.
        Me.ResetScrollInfo()

        If Me.Layout.Grid IsNot Nothing AndAlso Me.Layout.Grid.Created Then
            Me.Layout.Grid.ControlForGridDisplay.Update()
        End If

        If Me.Layout.Grid IsNot Nothing AndAlso Me.Layout.Grid.Created Then
            Dim displayControl As Control = Me.Layout.Grid.ControlForGridDisplay
            Dim rowScrollRegions As RowScrollRegionsCollection = Me.Layout.RowScrollRegions

            ' In the bottom region, the strip along the bottom is handled per column region.
            ' Where a horizontal scrollbar is needed, the paint rect stops above it. Elsewhere
            ' the strip is invalidated.
            If rowScrollRegions IsNot Nothing AndAlso Me.IsLastVisibleRegion Then
                Dim scrollbarArea As Rectangle = regionRect
                scrollbarArea.Y = regionRect.Bottom - SystemInformation.HorizontalScrollBarHeight

                Dim colScrollRegions As ColScrollRegionsCollection = Me.Layout.GetColScrollRegions(False)
                For k As Int32 = 0 To colScrollRegions.Count - 1
                    Dim csr As ColScrollRegion = colScrollRegions(k)

                    If csr.RequiresRegeneration() Then
                        regionRect.Height = scrollbarArea.Top - regionRect.Top
                    Else
                        scrollbarArea.X = csr.Origin
                        scrollbarArea.Width = csr.Extent

                        If Not isUpdating Then
                            displayControl.Invalidate(scrollbarArea, False)
                        End If
                    End If
                Next
            End If

            cardOverflow = cardOverflow OrElse Me.HasCardOverflow(True)

            If state.ScrollDelta <> 0 OrElse cardOverflow Then
                Dim flags As Short = 0

                state.ScrolledRect.X = regionRect.Left
                state.ScrolledRect.Width = regionRect.Width
                state.ScrolledRect = Rectangle.Intersect(state.ScrolledRect, regionRect)

                ' Page scrolls move too far for a pixel copy to pay off, so they always
                ' repaint in full.
                If scrollType = ScrollEventType.LargeDecrement OrElse scrollType = ScrollEventType.LargeIncrement Then
                    invalidateAll = True
                End If

                ' Pixel scrolling needs a scrollable background, no card overflow, and a
                ' non-empty scrolled rect.
                If Not cardOverflow AndAlso Me.Layout.IsBackgroundScrollable AndAlso Not state.ScrolledRect.IsEmpty AndAlso Not invalidateAll Then
                    Dim scrollSource As Rectangle = state.ScrolledRect
                    Dim exposedRect As Rectangle = state.ScrolledRect

                    ' The source is the area that stays on screen after moving by the delta.
                    ' Example: region 0..300 with delta -20 gives a source of 0..280 after
                    ' clipping.
                    scrollSource.Offset(0, state.ScrollDelta)
                    scrollSource = Rectangle.Intersect(scrollSource, regionRect)

                    If Not scrollSource.IsEmpty Then
                        Dim overlap As Rectangle

                        ' Rows that must be repainted anyway are trimmed off the end of the
                        ' copy source that touches them, so no stale pixels are moved.
                        If state.InvalidateAll Then
                            state.InvalidRect.X = regionRect.Left
                            state.InvalidRect.Width = regionRect.Right - state.InvalidRect.X
                            state.InvalidRect = Rectangle.Intersect(state.InvalidRect, regionRect)

                            overlap = Rectangle.Intersect(state.InvalidRect, scrollSource)

                            If Not overlap.IsEmpty Then
                                If overlap.Top = scrollSource.Top Then
                                    scrollSource.Y = overlap.Bottom
                                ElseIf overlap.Bottom = scrollSource.Bottom Then
                                    scrollSource.Height = overlap.Top - scrollSource.Top
                                End If
                            End If
                        End If

                        ' The exposed strip is what the copy leaves uncovered. Example: delta
                        ' -20 exposes 280..300 at the bottom. Delta +20 exposes 0..20 at the
                        ' top.
                        If state.ScrollDelta < 0 Then
                            exposedRect.Y = scrollSource.Bottom
                            exposedRect.Height = regionRect.Bottom - exposedRect.Top
                        Else
                            exposedRect.Height = scrollSource.Top - exposedRect.Top
                        End If

                        exposedRect = Rectangle.Intersect(exposedRect, regionRect)

                        ' The cached origin follows the pixel shift. The full-repaint branches
                        ' reset it to the base class offset instead.
                        Me._cachedScrollOrigin -= state.ScrollDelta

                        Dim updateRect As Rectangle = Rectangle.Empty

                        If Not isUpdating Then
                            If TypeOf displayControl Is UltraGridBase Then
                                CType(displayControl, UltraGridBase).ScrollDisplay(0, state.ScrollDelta, regionRect, scrollSource, updateRect, False, True, True, flags)
                            Else
                                DrawUtility.ScrollControl(displayControl, 0, state.ScrollDelta, regionRect, scrollSource, updateRect, False, True, True, flags)
                            End If

                            displayControl.Invalidate(exposedRect, False)
                            displayControl.Update()
                        End If
                    Else
                        ' Nothing of the source stays on screen, so the whole region is
                        ' repainted.
                        state.InvalidRect = regionRect
                        state.InvalidateAll = True
                        Me._cachedScrollOrigin = ScrollRegionBase.CachedOriginOffset
                    End If
                Else
                    state.InvalidRect = regionRect
                    state.InvalidateAll = True
                    Me._cachedScrollOrigin = ScrollRegionBase.CachedOriginOffset
                End If
            End If

            If state.InvalidateAll Then
                state.InvalidRect = Rectangle.Intersect(state.InvalidRect, regionRect)

                If Not state.InvalidRect.IsEmpty AndAlso Not isUpdating Then
                    displayControl.Invalidate(state.InvalidRect, False)
                End If
            End If

            If Not isUpdating Then
                displayControl.Update()
            End If
        End If

        ' AfterRowRegionScroll fires only when the committed top row differs from the one
        ' before the scroll.
        If originalFirstRow IsNot Me.firstRowResolved AndAlso Me.Layout.Grid IsNot Nothing Then
            Me.Layout.Grid.FireAfterRowRegionScroll(New RowScrollRegionEventArgs(Me))
        End If

        Return True
    End Function

#End Region 'ProcessScrollCore

#Region "Clone"

    ''' <summary>
    ''' Makes a temporary copy for a single scroll. MemberwiseClone shares every reference
    ''' field, so the visible rows are replaced with a fresh collection. Scroll state, tag,
    ''' extents and top row are then copied explicitly, which keeps the original unchanged until
    ''' OnScrollFinished.
    ''' </summary>
    Friend Function CloneRegion() As RowScrollRegion
        Dim clone As RowScrollRegion = CType(MyBase.MemberwiseClone(), RowScrollRegion)

        If clone Is Nothing Then
            Return Nothing
        End If

        clone.clonedFromRegion = Me

        clone.m_visibleRows = Nothing

        If clone.VisibleRows Is Nothing Then
            Return Nothing
        End If

        clone.extentLastResize = Me.extentLastResize

        clone.ScrollRowOffset = Me.ScrollOffset
        clone.BaseScrollIndex = Me.BaseScrollIndex
        clone.LastScrollEventType = Me.LastScrollEventType

        clone.tagValue = MyBase.Tag

        ' Copy the relevant properties to the clone
        '
        Me.CopyExtents(clone, Me)

        ' SetTopRow on a clone skips dirtying the layout's scroll regions, because
        ' SetTopRowCore checks IsClone.
        clone.SetTopRow(Me.firstRowResolved)

        Return clone
    End Function

    ''' <summary>
    ''' Copies only geometry and display settings. Visible rows and scroll state are handled
    ''' separately by the callers.
    ''' </summary>
    Friend Sub CopyExtents(target As RowScrollRegion, source As RowScrollRegion)
        target.Extent = source.Extent
        target.Origin = source.Origin
        target.Scrollbar = source.Scrollbar
        target.SizingMode = source.SizingMode
        target.Hidden = source.Hidden
    End Sub

#End Region 'Clone

#Region "GetFirstRowOffset"

    ' Returns the scroll position of the first row.
    '
    Private Function GetFirstRowOffset() As Int32
        ' The scroll position of the top row. A root row with no earlier visible sibling is
        ' position 0 without asking the row.
        If Me.firstRowResolved Is Nothing Then
            Return 0
        End If

        If Me.firstRowResolved.ParentRow Is Nothing AndAlso Not Me.firstRowResolved.HasPrevSibling(True) Then
            Return 0
        End If

        Return Me.firstRowResolved.ScrollPosition
    End Function

#End Region 'GetFirstRowOffset

#Region "ResetScrollInfo"

    ''' <summary>
    ''' Syncs the scrollbar range, page and value with the layout's scroll range and the top
    ''' row. A clone forwards to its original. Nothing changes when there is no scrollbar info,
    ''' no bands, or the grid is disabled.
    ''' </summary>
    Protected Overrides Sub ResetScrollInfo()

        If Me.IsClone Then
            Me.ClonedFrom.ResetScrollInfo()
            Return
        End If

        If Me.scrollBarInfo Is Nothing Then
            Return
        End If

        ' If there are no bands then there is nothing to verify.
        If Me.Layout.Bands.Count < 1 Then
            Return
        End If

        Dim position As Int32

        ' calculate the linear range for the thumb
        Dim linearRange As Int32 = Me.Layout.RowScrollRange - 1

        ' The page size is two thirds of the rows that fit, measured with the larger of band
        ' 0's row height and its default. Example: Extent 300 and row height 20 give 15 rows,
        ' so a page of 10.
        Dim extentDividedByMaxRowHeight As Double = CDbl(Me.Extent) / CDbl(Math.Max(Me.Layout.BandZero.RowHeightResolved, Me.Layout.BandZero.GetDefaultRowHeight()))
        Dim pageSize As Int32 = CInt(Fix(extentDividedByMaxRowHeight * 0.6666666666666666))

        position = Me.GetFirstRowOffset()

        ' When the whole range is no bigger than a page, the page is cut to keep the thumb
        ' movable. Example: range 6 gives linear range 5, page 10 and position 2, so the page
        ' becomes 5\2 = 2.
        If linearRange <= pageSize AndAlso position > 0 Then
            pageSize = linearRange \ position
        End If

        ' The maximum is raised by the page less one, so the highest reachable value equals
        ' the last scroll position. Example: linear range 99 and page 10 give a maximum of
        ' 108.
        linearRange = linearRange + pageSize - 1

        Me.scrollOffsetStep = 1

        Dim min As Int32 = 0
        Dim max As Int32 = linearRange
        Dim largeChange As Int32 = pageSize
        Dim value As Int32 = position

        If Not Me.Layout.Grid.Enabled Then
            Return
        End If

        Dim verifyScrollInfo As Boolean

        ' The scrollbar is written only when the first visible row is not the first row, or
        ' IsBottomRowClipped reports False. With no visible rows it is not written.
        If Me.VisibleRows.Count < 1 Then
            verifyScrollInfo = False
        Else
            verifyScrollInfo = Not Me.VisibleRows(0).IsFirstRow OrElse Not Me.IsBottomRowClipped(True)
        End If

        If verifyScrollInfo Then
            Try
                Me.ScrollBarInfo.Minimum = min
                Me.ScrollBarInfo.Maximum = max
                Me.ScrollBarInfo.LargeChange = largeChange
                ' The value is clamped into the new range. Errors from the scrollbar while
                ' applying the settings are discarded.
                Me.ScrollBarInfo.Value = Math.Max(min, Math.Min(max, value))
            Catch
            End Try
        End If
    End Sub

#End Region 'ResetScrollInfo

#Region "Clipping checks"

    Friend Function IsFirstVisibleRowClipped() As Boolean
        Dim firstVisibleRow As VisibleRow = If(Me.VisibleRows.Count > 0, Me.VisibleRows(0), Nothing)
        Return firstVisibleRow IsNot Nothing AndAlso firstVisibleRow.IsClipped()
    End Function

    Friend Function IsLastRowClipped() As Boolean
        Return Me.IsBottomRowClipped(False)
    End Function

    ''' <summary>
    ''' Returns True when the only visible row has its own scrollbar. It also returns True when
    ''' the last row has a scrollbar and that bar ends above the region bottom, after removing a
    ''' horizontal-scrollbar height in the bottom region. It returns False in every other case,
    ''' including a last row without a scrollbar.
    ''' </summary>
    Friend Function IsBottomRowClipped(verifyAllCRs As Boolean) As Boolean
        If Me.VisibleRows.Count < 1 Then
            Return False
        End If

        Dim lastVisRow As VisibleRow = Me.VisibleRows(Me.VisibleRows.Count - 1)

        Dim hScrollbarHeight As Int32 = SystemInformation.HorizontalScrollBarHeight
        Dim extent As Int32 = Me.Origin + Me.Extent

        If Me.VisibleRows.Count = 1 AndAlso lastVisRow.CalcHasScrollbar(True) Then
            Return True
        End If

        ' The last row extends past the region bottom, which counts as False.
        If extent < lastVisRow.BottomInClient Then
            Return False
        End If

        ' Only the bottom region loses space to the horizontal scrollbar. It is assumed either
        ' when all column regions are checked or when one has a horizontal bar.
        If Me.IsLastVisibleRegion Then
            If verifyAllCRs OrElse Me.Layout.GetColScrollRegions(False).HasHorizontalScrollbar(True) Then
                extent -= hScrollbarHeight

                If extent <= lastVisRow.BottomInClient Then
                    Return False
                End If
            End If
        End If

        If Not lastVisRow.CalcHasScrollbar(True) Then
            Return False
        End If

        ' The last row's own scrollbar extends the bottom that must fit inside the region.
        Dim scrollbarBottom As Int32 = lastVisRow.BottomInClient + lastVisRow.GetScrollbarExtent()

        If extent < scrollbarBottom Then
            Return False
        End If

        Return True
    End Function

#End Region 'Clipping checks

#Region "OnScrollFinished"

    ''' <summary>
    ''' Commits a clone's scroll to its original. The grid's BeforeRowRegionScroll event can
    ''' cancel a top-row change, and then the original is untouched and False is returned.
    ''' Otherwise the offsets, visible rows and top row are copied back, and the original is
    ''' marked for a rebuild.
    ''' </summary>
    Private Function OnScrollFinished(dirtyLayout As Boolean) As Boolean
        If Not Me.IsClone Then
            Return False
        End If

        If Me.ClonedFrom.firstRowResolved IsNot Me.firstRowResolved Then
            Dim grid As UltraGridBase = Me.Layout.Grid

            If grid IsNot Nothing Then
                Dim e As BeforeRowRegionScrollEventArgs = New BeforeRowRegionScrollEventArgs(Me, Me.ClonedFrom)
                grid.FireBeforeRowRegionScroll(e)

                Dim cancel As Boolean = e.Cancel
                If cancel Then
                    Return False
                End If
            End If
        End If

        Me.ClonedFrom.ScrollRowOffset = Me.ScrollRowOffset
        Me.ClonedFrom.BaseScrollIndex = Me.BaseScrollIndex
        Me.ClonedFrom.LastScrollEventType = Me.LastScrollEventType

        ' copy the VisibleRows collection from this instance to the cloned instance
        If Me.ClonedFrom.m_visibleRows IsNot Nothing Then
            Me.VisibleRows.CopyTo(Me.ClonedFrom.VisibleRows)
        Else
            ' If the original never built its rows, nothing is copied to it and the clone's
            ' rows are cleared instead.
            Me.VisibleRows.ClearInternal()
        End If

        Me.ClonedFrom.SetTopRowCore(Me.firstRowResolved, dirtyLayout)
        Me.ClonedFrom.SetDirty(True)

        Return True
    End Function

#End Region 'OnScrollFinished

#Region "SetTopRow"

    Friend Sub SetTopRow(row As UltraGridRow)
        Me.SetTopRowCore(row, True)
    End Sub

    ''' <summary>
    ''' Changes the stored top row without touching the visible rows. Only originals dirty the
    ''' layout's scroll regions, so a clone's changes stay private until committed.
    ''' </summary>
    Friend Sub SetTopRowCore(row As UltraGridRow, dirtyLayout As Boolean)
        If Me.firstRowResolved Is row Then
            Return
        End If

        If dirtyLayout AndAlso Not Me.IsClone Then
            Me.Layout.DirtyScrollRegions(False)
        End If

        Me.firstRowResolved = row
    End Sub

#End Region 'SetTopRow

#Region "LastScrollType and ScrollOffset"

    Friend Property LastScrollType() As ScrollEventType
        Get
            Return Me.LastScrollEventType
        End Get
        Set(value As ScrollEventType)
            Me.LastScrollEventType = value
        End Set
    End Property

    Friend Property ScrollOffset() As Int32
        Get
            Return Me.ScrollRowOffset
        End Get
        Set(value As Int32)
            Me.ScrollRowOffset = value
        End Set
    End Property

#End Region 'LastScrollType and ScrollOffset

#Region "Visible rows maintenance"

    Friend Sub ClearVisibleRowCache()
        Me.m_visibleRows.ClearInternal()
    End Sub

    ''' <summary>
    ''' Removes only the first visible row, without rebuilding or repainting. Used to trim the
    ''' collection directly.
    ''' </summary>
    Friend Sub RemoveFirstVisibleRow()
        Dim firstVisibleRow As VisibleRow = Me.VisibleRows(0)

        If firstVisibleRow IsNot Nothing Then
            Me.VisibleRows.RemoveInternal(firstVisibleRow)
        End If
    End Sub

    Friend Sub RemoveVisibleRow(visibleRow As VisibleRow)
        Me.m_visibleRows.RemoveInternal(visibleRow)
    End Sub

    Friend Sub RemoveLastVisibleRow()
        Dim lastVisibleRow As VisibleRow = Me.m_visibleRows.LastRow

        If lastVisibleRow IsNot Nothing Then
            Me.m_visibleRows.RemoveInternal(lastVisibleRow)
        End If
    End Sub

#End Region 'Visible rows maintenance

#Region "RegenerateRegion"

    ''' <summary>
    ''' Raises AfterRowRegionSize once per real change of the clipped height. While
    ''' AfterColRegionSize is still running, the notification is held back and the layout
    ''' dirtied afterwards. Hidden regions, an invisible grid and the first draw are skipped.
    ''' </summary>
    Friend Overrides Sub RegenerateRegion()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

        If grid Is Nothing Then
            Return
        End If

        If grid.IsEventInProgress(GridEventIds.AfterColRegionSize) Then
            Me.eventInterrupted = True
            Return
        End If

        If Not grid.Visible OrElse Me.Hidden OrElse grid.FirstDraw Then
            Return
        End If

        Dim currentExtent As Int32 = Me.ClippedExtent

        ' The last raised extent is stored before the event, so a handler that triggers a
        ' relayout does not raise it again.
        If currentExtent = Me.extentLastResize Then
            Return
        End If

        Me.extentLastResize = currentExtent

        Dim e As RowScrollRegionEventArgs = New RowScrollRegionEventArgs(Me)
        grid.RaiseGridEvent(GridEventIds.AfterRowRegionSize, e)

        If Me.eventInterrupted Then
            Me.Layout.DirtyGridElement(False, True)
        End If
    End Sub

#End Region 'RegenerateRegion

#Region "PositionScrollbar"

    ''' <summary>
    ''' Shows or hides this region's vertical scrollbar. It never runs while the thumb is
    ''' dragged, so the bar does not move under the mouse. Without a scrollbar rect yet, the
    ''' work is deferred with scrollbarPositionDirty, which RebuildVisibleRows later honours.
    ''' </summary>
    Friend Overrides Sub PositionScrollbar(resetScroll As Boolean)
        If Me.scrollBarInfo IsNot Nothing AndAlso Me.scrollBarInfo.IsThumbInDrag Then
            Return
        End If

        If Not Me.scrollbarRectSet Then
            ' no rect has been set so just set the dirty flag and return
            Me.scrollbarPositionDirty = True
            Return
        End If

        If Me.IsClone Then
            Me.clonedFromRegion.PositionScrollbar(resetScroll)
            Return
        End If

        Me.scrollbarPositionDirty = False

        ' The bar should show when RequiresRegeneration reports True and the region is not
        ' hidden.
        Dim show As Boolean = Me.RequiresRegeneration() AndAlso Not Me.Hidden

        ' When the needed visibility differs from the current rect, the bar keeps its present
        ' state for now. The rect is invalidated and the grid element dirtied, so the next
        ' layout places it.
        If show <> (Not Me.ScrollbarRect.IsEmpty) Then
            Me.scrollbarRectSet = False
            Me.scrollbarPositionDirty = True
            Me.Layout.DirtyGridElement()
            show = Not show
        ElseIf resetScroll Then
            Me.ResetScrollInfo()
        End If

        Me.ShowScrollbar(show, resetScroll)
    End Sub

#End Region 'PositionScrollbar

#Region "Row lookup"

    ''' <summary>
    ''' Bottom-up scan for the last row of the band that ends within the visible height. A row
    ''' that is only partly shown at the bottom is skipped.
    ''' </summary>
    Friend Function FindLastRowInBand(band As UltraGridBand) As UltraGridRow
        If Me.m_visibleRows Is Nothing OrElse Me.m_visibleRows.Count <= 0 Then
            Return Nothing
        End If

        Dim visibleExtent As Int32 = Me.GetVisibleExtent(Me.Layout.GetMostRecentColScrollRegion(False))

        For i As Int32 = Me.m_visibleRows.Count - 1 To 0 Step -1
            If Me.m_visibleRows(i).Bottom <= visibleExtent AndAlso Me.m_visibleRows(i).Band Is band Then
                Return Me.m_visibleRows(i).Row
            End If
        Next

        Return Nothing
    End Function

    Friend Function FindVisibleRow(row As UltraGridRow) As VisibleRow
        If Me.VisibleRows Is Nothing Then
            Return Nothing
        End If

        For i As Int32 = 0 To Me.VisibleRows.Count - 1
            Dim visRow As VisibleRow = Me.VisibleRows(i)

            If row Is visRow.Row Then
                Return visRow
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Top-down scan in client coordinates. The search stops at the first row starting at or
    ''' below the region bottom. Rows starting above the region top are skipped.
    ''' </summary>
    Friend Function FindFirstRowInBand(band As UltraGridBand) As UltraGridRow
        If Me.m_visibleRows Is Nothing OrElse Me.m_visibleRows.Count <= 0 Then
            Return Nothing
        End If

        Dim regionRect As Rectangle = New Rectangle()
        Me.GetRegionRect(regionRect, Me.Layout.GetMostRecentColScrollRegion(False))

        For i As Int32 = 0 To Me.m_visibleRows.Count - 1
            Dim rowTop As Int32 = Me.m_visibleRows(i).GetOrigin() + Me.Origin

            If rowTop >= regionRect.Bottom Then
                Return Nothing
            End If

            If rowTop >= regionRect.Top AndAlso Me.m_visibleRows(i).Band Is band Then
                Return Me.m_visibleRows(i).Row
            End If
        Next

        Return Nothing
    End Function

#End Region 'Row lookup

#Region "ScrollByType"

    Friend Sub ScrollByType(scrollType As ScrollEventType)
        Me.ProcessScrollDefault(Me.ScrollBarInfo, scrollType)
        Me.LastScrollEventType = ScrollEventType.EndScroll
    End Sub

#End Region 'ScrollByType

#Region "AreRowsCompatible"

    ''' <summary>
    ''' Rows are compatible when they share a band and are either both ordinary rows or both
    ''' group-by rows on the same column. GetRowAtPoint uses this to keep a drag selection to
    ''' one kind of row.
    ''' </summary>
    Friend Function AreRowsCompatible(row1 As UltraGridRow, row2 As UltraGridRow) As Boolean
        If row1.Band IsNot row2.Band Then
            Return False
        End If

        If TypeOf row1 Is UltraGridGroupByRow AndAlso Not TypeOf row2 Is UltraGridGroupByRow Then
            Return False
        End If

        If TypeOf row2 Is UltraGridGroupByRow AndAlso Not TypeOf row1 Is UltraGridGroupByRow Then
            Return False
        End If

        If TypeOf row1 Is UltraGridGroupByRow AndAlso TypeOf row2 Is UltraGridGroupByRow AndAlso _
            CType(row1, UltraGridGroupByRow).Column IsNot CType(row2, UltraGridGroupByRow).Column Then
            Return False
        End If

        Return True
    End Function

#End Region 'AreRowsCompatible

#Region "HasCardOverflow"

    ''' <summary>
    ''' True when any visible card area may not fit. With checkExtent False, any card area
    ''' counts. With checkExtent, a card area counts when it uses compressed cards, when its
    ''' content is taller than one band height, or when it reaches the available height.
    ''' ProcessScrollCore then repaints instead of pixel scrolling.
    ''' </summary>
    Friend Function HasCardOverflow(checkExtent As Boolean) As Boolean
        If Me.Hidden Then
            Return False
        End If

        If Me.m_visibleRows IsNot Nothing Then
            For i As Int32 = 0 To Me.m_visibleRows.Count - 1
                If Me.m_visibleRows(i).IsCardArea Then
                    If checkExtent Then
                        If Me.m_visibleRows(i).Row IsNot Nothing AndAlso _
                            Me.m_visibleRows(i).Row.Band.CardView AndAlso _
                            Me.m_visibleRows(i).Row.Band.HasCardSettings AndAlso _
                            CardStyle.Compressed = Me.m_visibleRows(i).Row.Band.CardSettings.Style Then
                            Return True
                        End If

                        ' Without column auto-fit, the bottom region may show a horizontal
                        ' scrollbar, so its height is not counted as available.
                        Dim availableExtent As Int32 = Me.Extent

                        If Not Me.Layout.AutoFitColumns AndAlso Me.IsLastVisibleRegion Then
                            availableExtent -= SystemInformation.HorizontalScrollBarHeight
                        End If

                        If Me.VisibleRows(i).Band.GetHeight(1) < Me.VisibleRows(i).GetCardAreaHeight() Then
                            Return True
                        End If

                        If Me.m_visibleRows(i).Bottom < availableExtent Then
                            Continue For
                        End If
                    End If

                    Return True
                End If
            Next
        End If

        Return False
    End Function

#End Region 'HasCardOverflow

#Region "GetRowAtPoint"

    ' Returns the visible row closest to the specified point, favoring
    ' the direction of the closest edge of the region to that point.
    Friend Function GetRowAtPoint(point As Point, item As GridItemBase) As VisibleRow
        ' Needs at least one visible row and an item to match against.
        If Me.VisibleRows.Count < 1 OrElse item Is Nothing Then
            Return Nothing
        End If

        Dim regionRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveColScrollRegion)

        Dim pivotRow As UltraGridRow = Nothing

        ' The pivot is used only when it is the same kind of item as the one being dragged and
        ' its row is compatible. Otherwise the search runs without a pivot.
        If Me.pivotItem IsNot Nothing AndAlso Me.pivotItem.GetType() Is item.GetType() Then
            pivotRow = Me.pivotItem.GetOwningRow()

            If pivotRow IsNot Nothing AndAlso Not Me.AreRowsCompatible(pivotRow, item.GetOwningRow()) Then
                pivotRow = Nothing
            End If
        End If

        Dim result As VisibleRow = Nothing
        Dim itemVisibleRow As VisibleRow = Nothing
        Dim row As UltraGridRow
        Dim visRow As VisibleRow
        Dim pivotTop As Int32 = 0
        Dim pivotBottom As Int32 = 0
        Dim rowTop As Int32
        Dim rowBottom As Int32
        Dim pivotFound As Boolean = False

        ' One pass finds either the pivot's position or, without a pivot, the visible row
        ' holding the dragged item. The latter is the fallback result.
        For n As Int32 = 0 To Me.m_visibleRows.Count - 1
            visRow = Me.m_visibleRows(n)

            If visRow.Row IsNot Nothing AndAlso Not visRow.Row.HiddenResolved Then
                If pivotRow IsNot Nothing Then
                    If visRow.Row IsNot pivotRow Then
                        Continue For
                    End If

                    pivotTop = Me.Origin + visRow.GetOrigin()
                    pivotBottom = pivotTop + visRow.Row.TotalHeight
                    pivotFound = True
                    Exit For
                End If

                If item.GetOwningRow() Is visRow.Row Then
                    itemVisibleRow = visRow
                    Exit For
                End If
            End If
        Next

        ' A pivot that scrolled out of view is placed at the region edge it left by. Lines
        ' scrolled down put it at the top edge, and lines scrolled up put it at the bottom
        ' edge.
        If Not pivotFound Then
            If Me.scrollDiff > 0 Then
                pivotTop = regionRect.Top
                pivotBottom = regionRect.Top
            End If

            If Me.scrollDiff < 0 Then
                pivotTop = regionRect.Bottom
                pivotBottom = regionRect.Bottom
            End If
        End If

        ' The point is above the top edge of the scroll region.
        If point.Y < regionRect.Top AndAlso Me.AreRowsCompatible(item.GetOwningRow(), Me.m_visibleRows(0).Row) Then
            ' Above the region, the first visible row is returned when it is compatible, which
            ' extends the selection upward.
            Return Me.m_visibleRows(0)
        End If

        ' The point is below the bottom edge of the scroll region.
        If point.Y > regionRect.Bottom Then
            ' Below the region, the lowest fully shown row is returned. If that row is
            ' incompatible or hidden, the edge case is dropped and the general search runs
            ' instead.
            For o As Int32 = Me.m_visibleRows.Count - 1 To 0 Step -1
                Dim bottomRow As VisibleRow = Me.m_visibleRows(o)

                If Me.Origin + bottomRow.Bottom <= regionRect.Bottom Then
                    If Not Me.AreRowsCompatible(item.GetOwningRow(), bottomRow.Row) OrElse bottomRow.Row.HiddenResolved Then
                        Exit For
                    End If

                    Return bottomRow
                End If
            Next
        End If

        ' Points above the pivot, or any point without a pivot, search from the top down.
        ' Points below the pivot search from the bottom up, so the first hit is the row
        ' nearest the point on the pivot's side.
        Dim searchDown As Boolean = point.Y <= pivotTop OrElse pivotRow Is Nothing
        Dim index As Int32 = If(searchDown, 0, Me.m_visibleRows.Count - 1)

        While index >= 0 AndAlso index < Me.m_visibleRows.Count
            visRow = Me.m_visibleRows(index)
            row = visRow.Row

            If Not row.HiddenResolved AndAlso Me.AreRowsCompatible(visRow.Row, item.GetOwningRow()) Then
                rowTop = Me.Origin + visRow.GetOrigin()
                rowBottom = rowTop + row.TotalHeight

                ' Only compatible, unhidden rows that overlap the region vertically are
                ' hit-tested.
                If rowTop < regionRect.Bottom AndAlso rowBottom >= regionRect.Top Then
                    If point.Y >= rowTop Then
                        If point.Y <= rowBottom Then
                            result = visRow
                            Exit While
                        End If

                        ' Searching upward below the pivot, the first compatible row at or
                        ' below the pivot's bottom that starts above the point is taken, even
                        ' if the point falls in a gap.
                        If pivotRow IsNot Nothing AndAlso Not searchDown AndAlso rowTop >= pivotBottom Then
                            result = visRow
                            Exit While
                        End If
                    ElseIf pivotRow IsNot Nothing Then
                        ' Searching downward above the pivot, a row starting at or above the
                        ' pivot's top is taken when the point lies above that row.
                        If searchDown AndAlso rowTop <= pivotTop Then
                            result = visRow
                            Exit While
                        End If
                    End If
                End If
            End If

            index += If(searchDown, 1, -1)
        End While

        ' With no match, the row of the dragged item is returned, which may itself be Nothing.
        If result Is Nothing Then
            Return itemVisibleRow
        End If

        Return result
    End Function

#End Region 'GetRowAtPoint

#Region "AutoScroll"

    ''' <summary>
    ''' Decides whether a drag point outside the region should auto-scroll, and how often. The
    ''' interval shrinks as the point moves farther away: beyond 100 pixels gives 40, 30 pixels
    ''' gives 200, and 6 or less gives 500. Points inside the region never scroll.
    ''' </summary>
    Friend Function ShouldAutoScroll(point As Point, ByRef interval As Int32) As Boolean
        Dim regionRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveColScrollRegion)

        If point.Y >= regionRect.Top AndAlso point.Y <= regionRect.Bottom Then
            Return False
        End If

        Dim distance As Int32 = 0

        If point.Y < regionRect.Top Then
            distance = regionRect.Top - point.Y
        ElseIf regionRect.Bottom < point.Y Then
            distance = point.Y - regionRect.Bottom
        End If

        If distance > 100 Then
            interval = 40
        ElseIf distance > 80 Then
            interval = 65
        ElseIf distance > 60 Then
            interval = 80
        ElseIf distance > 50 Then
            interval = 100
        ElseIf distance > 40 Then
            interval = 150
        ElseIf distance > 20 Then
            interval = 200
        ElseIf distance > 10 Then
            interval = 300
        ElseIf distance > 6 Then
            interval = 400
        Else
            interval = 500
        End If

        ' No scroll is requested toward an edge whose clipping check reports True. The
        ' interval is still written.
        If point.Y > regionRect.Bottom AndAlso Me.IsLastRowClipped() Then
            Return False
        End If

        If point.Y < regionRect.Top AndAlso Me.IsFirstVisibleRowClipped() Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Scrolls one line toward the point's edge and records the net line count. GetRowAtPoint
    ''' uses that count to place a pivot that has left the view.
    ''' </summary>
    Friend Sub AutoScrollToPoint(point As Point, interval As Int32)
        Dim regionRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Me.GetRegionRect(regionRect, Me.Layout.Grid.ActiveColScrollRegion)

        Dim scrollType As ScrollEventType = ScrollEventType.SmallDecrement

        If point.Y < regionRect.Top Then
            scrollType = ScrollEventType.SmallDecrement
        ElseIf point.Y > regionRect.Bottom Then
            scrollType = ScrollEventType.SmallIncrement
        Else
            Return
        End If

        Dim scrolled As Boolean = Me.ProcessScrollDefault(Me.ScrollBarInfo, scrollType)
        Me.LastScrollType = ScrollEventType.EndScroll

        ' Only scrolls that actually moved count, so a scroll refused at the ends leaves the
        ' count unchanged.
        If scrolled Then
            If scrollType = ScrollEventType.SmallDecrement Then
                Me.scrollDiff -= 1
                Return
            End If

            If scrollType = ScrollEventType.SmallIncrement Then
                Me.scrollDiff += 1
            End If
        End If
    End Sub

#End Region 'AutoScroll

#Region "RowScrollRegion TypeConverter"

    ''' <summary>
    ''' TypeConverter for RowScrollRegion object.
    ''' </summary>
    Public NotInheritable Class RowScrollRegionTypeConverter
        Inherits ExpandableObjectConverter

        ''' <summary>
        ''' Adds InstanceDescriptor as a target type, which lets designer code generation
        ''' recreate a region through the public constructor.
        ''' </summary>
        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            If destinationType Is GetType(InstanceDescriptor) Then
                Return True
            End If

            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is Nothing Then
                Throw New ArgumentNullException("destinationType")
            End If

            If (destinationType Is GetType(InstanceDescriptor)) AndAlso (TypeOf value Is RowScrollRegion) Then
                Dim scrollRegion As RowScrollRegion = CType(value, RowScrollRegion)

                ' Constructor that takes extent
                '
                Dim constructor As ConstructorInfo = GetType(RowScrollRegion).GetConstructor(New [Type]() {GetType(Int32)})
                ' Only the extent is carried through the descriptor. If the constructor is not
                ' found, the base converter handles the value.
                If constructor IsNot Nothing Then
                    Return New InstanceDescriptor(constructor, New Object() {scrollRegion.Extent})
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class 'RowScrollRegionTypeConverter

#End Region 'RowScrollRegion TypeConverter

End Class 'RowScrollRegion

#End Region 'RowScrollRegion Class
