#Region " Imports "

Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Infragistics.Win
#End Region


''' <summary>
''' A UIElement representing the actual cells in rows.
''' </summary>
Public Class RowCellAreaUIElement
    Inherits AdjustableUIElement


    ' Row that was positioned the last time so its cell elements can be reused.
    Private lastUsedRow As UltraGridRow = Nothing

    ' Cached active state of the row so the cells only get invalidated when
    ' the active state changes.
    Private firstCellFocusStateCached2 As Boolean = False

    ' Cached selected state of the row so the cells only get invalidated when
    ' the selected state changes.
    Private firstCellFocusStateCached As Boolean = False

    ' Flags to optimize card rendering
    Private firstCardAreaRow As Boolean = False
    ''' <summary>
    ''' Read through InLastCardAreaCol by AdjustCardCellRect to decide whether a card cell's
    ''' right edge is widened. Together with firstCardAreaRow it is changed only through its
    ''' Friend property and starts as False.
    ''' </summary>
    Private lastCardAreaCol As Boolean = False

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="parent">The parent UIElement for the RowCellAreaUIElement.</param>
    ''' <remarks>The constructor should not be directly invoked from application code.</remarks>
    Friend Sub New(ByVal parent As UIElement)
        ' The two flags go unchanged to AdjustableUIElement. Whether resizing is offered is
        ' decided further by Adjustable, SupportsUpDownAdjustments and GetAdjustmentRange
        ' below.
        MyBase.New(parent, False, True)
    End Sub

    ''' <summary>
    ''' Returns the row associated with this element.
    ''' </summary>
    Public ReadOnly Property Row As UltraGridRow
        Get
            ' The row is looked up through the parent's context on every access rather than
            ' stored. Every member that uses Me.Row therefore sees whatever row the parent
            ' currently carries.
            Return DirectCast(MyBase.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End Get
    End Property

#Region "OnClick"

    ''' <summary>
    ''' Overrides UIElement.OnClick
    ''' </summary>
    Protected Overrides Sub OnClick()
        ' A click activates the row only when the owning UltraGrid has focus. If the layout's
        ' grid is not an UltraGrid, the cast yields Nothing and activation goes ahead.
        Dim temp As UltraGrid = TryCast(Me.Row.Layout.Grid, UltraGrid)

        If temp IsNot Nothing AndAlso Not temp.HasFocus Then
            Return
        End If

        ' make the row active
        Me.Row.Band.Layout.Grid.ActiveRow = Me.Row
    End Sub

#End Region

#Region "PositionChildElements"

    ''' <summary>
    ''' Overrides UIElement.PositionChildElements
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        ' The column scroll region of the enclosing intersection element supplies the visible
        ' headers that drive horizontal placement. With no region, no child is positioned and
        ' the previous children stay as they are.
        Dim csr As ColScrollRegion = DirectCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement).ColScrollRegion
        If csr Is Nothing Then
            Return
        End If

        ' Different code for Cards
        If Me.Row.IsCard Then
            ' Card rows stack their cells vertically instead of following the column headers,
            ' so they take a separate path.
            Me.PositionCards()
            Return
        End If

        ' The previous children are captured as a pool of reusable elements before the
        ' collection is reset. The PositionCell overloads clear each pool slot they take. Pool
        ' entries that are not taken are never added back, so they drop out of the new child
        ' list.
        Dim elements As UIElementsCollection = Me.ChildElements

        ' Invalidate the collections object so it gets refreshed
        ' the next time it is accesed
        Me.childElementsCollection = Nothing

        ' Only X, Y, Width and Height of this rectangle are overwritten per header. Keeping it
        ' outside the loop is safe because every field is reassigned before use.
        Dim cellRect As Rectangle = New Rectangle(0, 0, 0, 0)
        Dim myrect As Rectangle
        Dim firstBandHeaderPositioned As Boolean = False
        Dim gridRow As UltraGridRow = Me.Row
        If gridRow Is Nothing OrElse gridRow.Band Is Nothing Then
            Return
        End If
        Dim band As UltraGridBand = gridRow.Band
        Dim rsExtent As Integer = band.RowSelectorExtent
        Dim preRowExtent As Integer = band.PreRowAreaExtent
        ' True when this pass lays out the same row as the previous pass, which lets the cell
        ' lookup try to match elements by column first. It is passed ByRef down to the cell
        ' lookup, which can turn it off for the rest of this pass once a mismatch is seen.
        Dim isLastUsedRow As Boolean = gridRow Is Me.lastUsedRow
        Me.lastUsedRow = gridRow

        ' Only redraw the rows whose active state changed or, if the band has
        ' selected row appearance, whose selected state changed.
        Dim needsInvalidate As Boolean = Me.firstCellFocusStateCached2 <> gridRow.IsActiveRow

        ' A change in selection forces a repaint only when the band's override or the layout's
        ' override defines a selected row appearance. Otherwise selection does not change how
        ' the cells look here.
        If Not needsInvalidate Then
            ' Check for the selected state. Need to invalidate if the selected state changed
            ' only if the band has selected row appearance.
            If (band IsNot Nothing AndAlso band.HasOverride AndAlso band.Override.HasSelectedRowAppearance) _
                OrElse (band IsNot Nothing AndAlso band.Layout IsNot Nothing AndAlso band.Layout.HasOverride AndAlso band.Layout.Override.HasSelectedRowAppearance) Then
                needsInvalidate = Me.firstCellFocusStateCached <> gridRow.Selected
            End If
        End If

        ' Both cached states are refreshed on every pass. The comparison on the next pass is
        ' therefore against this pass's state, even when nothing was invalidated now.
        Me.firstCellFocusStateCached2 = gridRow.IsActiveRow

        ' Persist the selected state as well.
        Me.firstCellFocusStateCached = gridRow.Selected

        ' Cells entirely outside this clip rectangle are skipped by PositionCell, so only
        ' visible cells get elements.
        Dim clipRectInElemSpace As Rectangle = Me.ClipRect

        ' Flat spacing means zero cell spacing with visible cell borders. Adjacent cells are
        ' then moved one pixel left so that neighbouring borders share a single line instead
        ' of drawing a double one.
        Dim useFlatModeSpacing As Boolean = 0 = band.CellSpacingResolved AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleCellResolved)
        ' With no row border, spacing below 1 and visible cell borders, the cells themselves
        ' must draw the row's outer edges. PositionCell then grows the top row and the
        ' top-left cell by a pixel.
        Dim fixedBorders As Boolean = band.BorderStyleRowResolved = UIElementBorderStyle.None AndAlso band.CellSpacingResolved < 1 AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleCellResolved)

        ' The visible headers can belong to several bands. Headers before this band's first
        ' header are skipped, and the loop stops at the first other-band header after it. This
        ' relies on a band's visible headers being contiguous.
        For i As Integer = 0 To csr.VisibleHeaders.Count - 1
            Dim vh As VisibleHeader = csr.VisibleHeaders(i)
            If vh.Header Is Nothing Then
                Continue For
            End If

            ' A header from another band either ends the scan, when this band's headers have
            ' already started, or is passed over while still searching for them.
            If vh.Header.Band IsNot band Then
                If firstBandHeaderPositioned Then
                    Exit For
                End If

                Continue For
            End If

            firstBandHeaderPositioned = True

            cellRect.Y = Me.Rect.Top
            cellRect.Height = Me.Rect.Height
            ' X comes from the header's position within this scroll region. The width excludes
            ' the header's row selector extent, so cells start after the selector area.
            cellRect.X = vh.Header.GetRectPos(csr, False)
            cellRect.Width = vh.Header.Extent - vh.Header.RowSelectorExtent

            ' The auto-preview strip takes its height from the bottom of the element, so the
            ' cells are shortened by exactly that amount.
            If gridRow.AutoPreviewEnabled Then
                cellRect.Height -= gridRow.AutoPreviewHeight
            End If

            If vh.Header.IsGroup Then
                ' Grouped columns are laid out relative to the group header's rectangle, using
                ' each column's RelativeOrigin within the group.
                Dim groupColumns As GroupColumnsCollection = vh.Header.Group.Columns

                If groupColumns IsNot Nothing Then
                    For j As Integer = 0 To groupColumns.Count - 1
                        Dim groupColumn As UltraGridColumn = groupColumns(j)

                        myrect = cellRect
                        myrect.X += groupColumn.RelativeOrigin
                        myrect.Width -= groupColumn.RelativeOrigin

                        ' In the first group, columns after the first are moved left by the
                        ' pre-row and row selector extents. This lines them up with the area
                        ' the group's first column covers.
                        If vh.Header.FirstItem AndAlso Not groupColumn.FirstItem Then
                            myrect.X -= preRowExtent + rsExtent
                            myrect.Width += preRowExtent + rsExtent
                        End If

                        ' The width set by the adjustments above is replaced here. The last
                        ' column in a level stretches to the group's right edge, and any other
                        ' column takes its own effective width.
                        If groupColumn.LastItemInLevel Then
                            myrect.Width = cellRect.Right - myrect.Left
                        Else
                            myrect.Width = groupColumn.CalcEffectiveWidth()
                        End If

                        If useFlatModeSpacing Then
                            ' Flat-mode overlap is applied to every grouped column except the
                            ' first column of a level in the first group. That column has no
                            ' left neighbour to share a border with.
                            If Not vh.Header.FirstItem OrElse Not groupColumn.FirstItemInLevel Then
                                myrect.X -= 1
                                myrect.Width += 1
                            End If
                        End If

                        Me.PositionCell(elements, GetType(CellUIElement),
                            myrect, clipRectInElemSpace, gridRow, groupColumn,
                            isLastUsedRow, needsInvalidate, fixedBorders)
                    Next
                End If
            Else
                If useFlatModeSpacing Then
                    ' Outside UltraGrid every column shifts. Inside UltraGrid, only the first
                    ' header keeps its left edge.
                    If Not TypeOf gridRow.Layout.Grid Is UltraGrid OrElse Not vh.Header.FirstItem Then
                        cellRect.X -= 1
                        cellRect.Width += 1
                    End If
                End If

                Me.PositionCell(elements, GetType(CellUIElement),
                    cellRect, clipRectInElemSpace, gridRow, vh.Header.Column,
                    isLastUsedRow, needsInvalidate, fixedBorders)
            End If
        Next

        ' The preview strip is measured from the element's full rectangle, not from the
        ' shortened cellRect, so it sits below the cells.
        If gridRow.AutoPreviewEnabled Then
            Dim autoPreviewRect As Rectangle = Me.rectValue
            If (autoPreviewRect.Height > 0) _
                AndAlso (gridRow.AutoPreviewHeight > 0) Then
                ' Example: Bottom=120 and AutoPreviewHeight=30 give Y=89 and Height=31, so the
                ' strip spans 89 to 120. With the element top at 80 and height 40, the cells
                ' end at 90, so the strip overlaps their last pixel row.
                Dim idx As Integer = autoPreviewRect.Bottom - gridRow.AutoPreviewHeight - 1

                autoPreviewRect.Height = gridRow.AutoPreviewHeight + 1
                autoPreviewRect.Y = idx

                ' With a visible row border the strip grows one more pixel upward. In the
                ' example it becomes Y=88 and Height=32.
                If Me.Row.Layout.NonAnimatedIsBorderStyleVisible(Me.BorderStyle) Then
                    autoPreviewRect.Y -= 1
                    autoPreviewRect.Height += 1
                End If

                Me.PositionCell(elements, GetType(RowAutoPreviewUIElement), autoPreviewRect, clipRectInElemSpace,
                    gridRow, Nothing, isLastUsedRow, needsInvalidate, fixedBorders)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Positions either a cell element for a column or the auto-preview element, and appends
    ''' the result to the new child collection. isLastUsedRow is ByRef so that the lookup's
    ''' decision to stop same-row matching reaches the caller's loop.
    ''' </summary>
    Private Sub PositionCell(ByVal elements As UIElementsCollection, ByVal elementType As Type, ByVal cellRect As Rectangle, ByVal clipRectInElemSpace As Rectangle, ByVal gridRow As UltraGridRow, ByVal column As UltraGridColumn, ByRef isLastUsedRow As Boolean, ByVal needsInvalidate As Boolean, ByVal fixedBorders As Boolean)
        ' An element that falls outside the clip rectangle is not positioned or re-added. Any
        ' pooled element it had is not used for it.
        If Not cellRect.IntersectsWith(clipRectInElemSpace) Then
            Return
        End If

        Dim cellElem As UIElement = Nothing

        If GetType(CellUIElement) Is elementType Then
            ' A cell element needs a column. A header without one yields no element.
            If column Is Nothing Then
                Return
            End If

            ' The column adjusts the rectangle in three steps: for fixed headers, then for
            ' this row, then for its hit-test extent. Each step works on the result of the one
            ' before, because the rectangle is passed on in order.
            column.AdjustCellRectForFixedHeaders(cellRect)
            column.AdjustCellRect(cellRect, gridRow)
            column.CellClipRectHitTestExtent(cellRect)

            If fixedBorders Then
                ' Draw the first row which would draw the top border.
                If column.Level = 0 AndAlso gridRow.RowSpacingBeforeResolved < 1 AndAlso gridRow.RowSpacingAfterResolved < 1 Then
                    cellRect.Y -= 1
                    cellRect.Height += 1
                End If

                ' Extend the top left cell by one pixel to overlap with the row selectors.
                If column.FirstItemInLevel AndAlso column.Band.RowSelectorExtent > 0 Then
                    If column.Group Is Nothing OrElse column.Group.FirstItem Then
                        cellRect.X -= 1
                        cellRect.Width += 1
                    End If
                End If
            End If

            ' The overload returns either a reused element or a new one, already given this
            ' column and rectangle.
            cellElem = Me.PositionCell(elements, cellRect, gridRow, column,
                isLastUsedRow, needsInvalidate)

            ' The cell is disabled when the row's resolved activation for the column is
            ' Disabled. It is also disabled when the row reports a cell for that column and
            ' that cell's own activation resolves to Disabled. In every other case Enabled is
            ' set back to True, which matters because reused elements carry the previous
            ' state.
            If Activation.Disabled = Me.Row.GetActivationResolved(column) _
                OrElse gridRow IsNot Nothing AndAlso gridRow.HasCell(column) AndAlso Activation.Disabled = gridRow.Cells(column).ActivationResolved Then
                cellElem.Enabled = False
            Else
                cellElem.Enabled = True
            End If
        ElseIf GetType(RowAutoPreviewUIElement) Is elementType Then
            If gridRow Is Nothing Then
                Return
            End If

            ' The width and height are clamped to at least 1. Example: X=10 with Width=0 gives
            ' Right=10, so Max(10, 11)-10=1. A negative width of -5 likewise becomes 1.
            cellRect.Width = Math.Max(cellRect.Right, cellRect.Left + 1) - cellRect.X
            cellRect.Height = Math.Max(cellRect.Bottom, cellRect.Top + 1) - cellRect.Y

            ' cellElem is still Nothing at this point, so a new preview element is created on
            ' each pass.
            If cellElem Is Nothing Then
                cellElem = New RowAutoPreviewUIElement(Me, cellRect)
            Else
                cellElem.Rect = cellRect
            End If
        End If

        If cellElem IsNot Nothing Then
            ' Elements are added to the fresh collection in positioning order, which becomes
            ' the child order.
            MyBase.ChildElements.Add(cellElem)
        End If

        Return
    End Sub


    ''' <summary>
    ''' Finds an element to reuse for the column, or creates one. When the row is unchanged, it
    ''' first looks for the element that already showed this column. If that fails, it takes a
    ''' leftover cell element from the pool. Only a fresh element is constructed, and the pool
    ''' slot of any reused one is cleared.
    ''' </summary>
    Private Function PositionCell(ByVal elements As UIElementsCollection, ByVal rect As Rectangle,
        ByVal gridRow As UltraGridRow, ByVal column As UltraGridColumn,
        ByRef lastUsedElement As Boolean, ByVal needsInvalidate As Boolean) As CellUIElement
        Dim cellUIElem As CellUIElement = Nothing

        ' first check the most recently modified element
        If lastUsedElement Then
            ' An empty or missing pool ends same-row matching for the rest of this pass.
            If elements Is Nothing OrElse elements.Count < 1 Then
                lastUsedElement = False

            Else
                For i As Integer = 0 To elements.Count - 1
                    Dim existingCellElem As CellUIElement = TryCast(elements(i), CellUIElement)

                    ' A matching column that belongs to a different row means the pool no
                    ' longer reflects this row. Matching by column is then switched off
                    ' through the ByRef flag.
                    If existingCellElem IsNot Nothing AndAlso
                        existingCellElem.Column Is column Then
                        ' if the column and row dont match get out
                        If existingCellElem.Row IsNot gridRow Then
                            lastUsedElement = False
                            Exit For
                        End If

                        cellUIElem = existingCellElem
                        ' Clearing the slot keeps one element from being handed to two columns
                        ' and keeps it from counting as left over.
                        elements(i) = Nothing
                        Exit For
                    End If
                Next
            End If
        End If

        If cellUIElem IsNot Nothing Then
            Dim oldRect As Rectangle = cellUIElem.Rect
            ' A reused element is only shifted when nothing needs repainting, its size is
            ' unchanged, and its verified cache version equals the layout's version plus the
            ' column's version. Any other case assigns the full rectangle.
            If Not needsInvalidate _
                AndAlso oldRect.Size = rect.Size _
                AndAlso cellUIElem.VerifiedCellChildElementsCacheVersion _
                = gridRow.Band.Layout.CellChildElementsCacheVersion + column.CellChildElementsCacheVersion Then
                ' Example: an old position of (10,20) and a new one of (10,45) give an offset
                ' of (0,25) with the size kept.
                cellUIElem.Offset(rect.Left - oldRect.Left, rect.Top - oldRect.Top, True)
            Else
                cellUIElem.Rect = rect
            End If

            Return cellUIElem
        End If

        ' now try to find the existing element starting from the end
        If lastUsedElement Then
            ' The flag is still True here only when no element had this column. The last
            ' remaining cell element is taken, scanning from the end.
            For i As Integer = elements.Count - 1 To 0 Step -1
                Dim existingCellElem As CellUIElement = TryCast(elements(i), CellUIElement)

                If existingCellElem IsNot Nothing Then
                    cellUIElem = existingCellElem
                    elements(i) = Nothing
                    Exit For
                End If
            Next
        Else
            ' if last used element isnt being used while positioning
            ' then look for an element of the same column, else use the
            ' last cell element found
            Dim useIndex As Integer = -1

            ' useIndex ends at the last cell element scanned. If no element has this column,
            ' that element is reused instead.
            For i As Integer = 0 To elements.Count - 1
                Dim existingCellElem As CellUIElement = TryCast(elements(i), CellUIElement)

                If existingCellElem IsNot Nothing Then
                    useIndex = i

                    If existingCellElem.Column Is column Then
                        cellUIElem = existingCellElem
                        elements(i) = Nothing
                        Exit For
                    End If

                End If
            Next

            If cellUIElem Is Nothing AndAlso useIndex >= 0 Then
                cellUIElem = TryCast(elements(useIndex), CellUIElement)
                elements(useIndex) = Nothing
            End If
        End If

        If cellUIElem Is Nothing Then
            ' A new element is created only when the pool has no cell element left.
            cellUIElem = New CellUIElement(Me)
        End If

        ' always set the column
        cellUIElem.SetPrimaryColumn(column)
        ' Reused elements may come from another column, so the column and rectangle are always
        ' assigned here.
        cellUIElem.Rect = rect

        Return cellUIElem
    End Function

#End Region

#Region "PositionCards"

    ''' <summary>
    ''' Lays out a card. Every visible column gets a full-width slice of the area inside the
    ''' borders, stacked from the top by each column's CardCellHeight. Example: heights 18, 18
    ''' and 24 give tops at Top+0, Top+18 and Top+36.
    ''' </summary>
    Private Sub PositionCards()
        Dim csr As ColScrollRegion = DirectCast(Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement).ColScrollRegion

        Dim pRect As System.Drawing.Rectangle
        Dim gridRow As UltraGridRow = Me.Row
        Dim band As UltraGridBand = gridRow.Band
        Dim elements As UIElementsCollection = Me.ChildElements
        ' As in PositionChildElements, the old children become a pool and the collection is
        ' rebuilt from the cells positioned below.
        Me.childElementsCollection = Nothing
        Dim useFlatModeSpacing As Boolean = 0 = band.CellSpacingResolved AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleCellResolved)
        Dim useFlatModeSpacingCardHorz As Boolean

        ' If the border style is set to none use only cell spacing to determine
        ' whether to draw a 3D rect as card separator
        If Not gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleRowResolved) Then
            If band.CardSpacingHorizontal <> 0 AndAlso band.CardSettings.Style = CardStyle.MergedLabels Then
                useFlatModeSpacingCardHorz = False
            Else
                useFlatModeSpacingCardHorz = band.CellSpacingResolved = 0 _
                    AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleCellResolved)
            End If
        Else
            ' If the border style is set then use it to determine whether to draw
            ' a mini 3D separator
            useFlatModeSpacingCardHorz = band.CellSpacingResolved = 0 _
                AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleRowResolved)
        End If

        ' The vertical flag depends only on zero cell spacing and a visible row border.
        Dim useFlatModeSpacingVert As Boolean = band.CellSpacingResolved = 0 _
            AndAlso gridRow.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleRowResolved)

        ' The header returned for this row is compared with each laid-out header, and a match
        ' lets AdjustCardCellRect grow that cell by one pixel.
        Dim overrideHeader As HeaderBase = band.GetRowFilterHeader(Me.Row)

        ' This becomes False after the first positioned cell, across group boundaries too.
        ' Only the very first card cell gets first-cell treatment.
        Dim isFirstCol As Boolean = True
        Dim yCardCaptionOffset As Integer = 0
        Dim header As HeaderBase = Nothing
        Dim standaloneColumn As UltraGridColumn = Nothing

        For i As Integer = 0 To band.OrderedHeaders.Count - 1
            header = band.OrderedHeaders(i)

            ' Hidden headers are skipped. Inside a group, each column's own header visibility
            ' and its visibility in this row are checked as well.
            If header Is Nothing OrElse header.Hidden Then
                Continue For
            End If

            If header.IsGroup Then
                Dim groupColumns As GroupColumnsCollection = header.Group.Columns

                If groupColumns IsNot Nothing Then
                    For j As Integer = 0 To groupColumns.Count - 1
                        standaloneColumn = groupColumns(j)

                        If Not standaloneColumn.Header.Hidden AndAlso
                            standaloneColumn.IsVisibleInRow(Me.Row) Then
                            pRect = Me.RectInsideBorders

                            ' The offset advances even when PositionCardCell later skips the
                            ' cell, so the cells that follow keep their places.
                            pRect.Y = Me.Rect.Top + yCardCaptionOffset
                            pRect.Height = standaloneColumn.CardCellHeight

                            ' Increment the yindent with the rect
                            ' height
                            yCardCaptionOffset += pRect.Height

                            Me.PositionCardCell(elements, pRect, gridRow, band, standaloneColumn,
                                useFlatModeSpacing, useFlatModeSpacingCardHorz, useFlatModeSpacingVert, isFirstCol, header.Equals(overrideHeader))

                            isFirstCol = False
                        End If
                    Next
                End If
            Else
                ' Ungrouped columns only need the per-row visibility check, because hidden
                ' headers were already skipped.
                If header.Column.IsVisibleInRow(Me.Row) Then
                    pRect = Me.RectInsideBorders

                    pRect.Y = Me.Rect.Top + yCardCaptionOffset
                    pRect.Height = header.Column.CardCellHeight

                    ' Increment the yindent with the rect
                    ' height
                    yCardCaptionOffset += pRect.Height

                    Me.PositionCardCell(elements, pRect, gridRow, band, header.Column,
                        useFlatModeSpacing, useFlatModeSpacingCardHorz, useFlatModeSpacingVert, isFirstCol, header.Equals(overrideHeader))

                    isFirstCol = False
                End If
            End If
        Next
    End Sub

    Private Sub PositionCardCell(ByVal elements As UIElementsCollection, ByVal rect As Rectangle, ByVal gridRow As UltraGridRow, ByVal band As UltraGridBand, ByVal standaloneColumn As UltraGridColumn, ByVal useFlatModeSpacing As Boolean, ByVal useFlatModeSpacingCardHorz As Boolean, ByVal useFlatModeSpacingVert As Boolean, ByVal isFirstCol As Boolean, ByVal isOverrideHeader As Boolean)
        ' Card cells are culled against the element's own rectangle, not against a clip
        ' rectangle.
        If Not rect.IntersectsWith(Me.rectValue) Then
            Return
        End If

        ' Rectangle adjustments happen before the element is fetched, and AdjustCardCellRect
        ' changes rect through ByRef.
        standaloneColumn.CellClipRectHitTestExtent(rect)
        Me.AdjustCardCellRect(rect, gridRow, band, useFlatModeSpacing, useFlatModeSpacingCardHorz, useFlatModeSpacingVert, isFirstCol, isOverrideHeader)

        ' A leftover cell element is taken from the pool when one exists, with no matching by
        ' column. SetPrimaryColumn then rebinds it.
        Dim cellElem As CellUIElement = DirectCast(UIElement.ExtractExistingElement(elements, GetType(CellUIElement), True), CellUIElement)

        If cellElem Is Nothing Then
            cellElem = New CellUIElement(Me)
        End If

        cellElem.SetPrimaryColumn(standaloneColumn)
        cellElem.Rect = rect

        ' Disable the cell if its activation resolves to Disabled.
        If Activation.Disabled = gridRow.GetActivationResolved(standaloneColumn) _
            OrElse gridRow IsNot Nothing AndAlso gridRow.HasCell(standaloneColumn) AndAlso Activation.Disabled = gridRow.Cells(standaloneColumn).ActivationResolved Then
            ' Enabled is set both ways, so a reused element cannot keep a disabled state from
            ' another column or row.
            cellElem.Enabled = False
        Else
            cellElem.Enabled = True
        End If

        MyBase.ChildElements.Add(cellElem)
    End Sub

    ''' <summary>
    ''' Widens or moves a card cell by single pixels so that its border lines merge with
    ''' neighbouring cells, labels, the header, or the row and card area borders. Which edges
    ''' move depends on which border styles are visible, whether a caption is shown, label
    ''' merging, card spacing, and the card's position flags.
    ''' </summary>
    Private Sub AdjustCardCellRect(ByRef rect As Rectangle, ByVal gridRow As UltraGridRow, ByVal band As UltraGridBand, ByVal useFlatModeSpacing As Boolean, ByVal useFlatModeSpacingCardHorz As Boolean, ByVal useFlatModeSpacingCardVert As Boolean, ByVal isFirstCol As Boolean, ByVal isOverrideHeader As Boolean)
        Dim useFlatMode3D As Boolean = band.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleRowResolved)
        Dim useFlatModeCardArea As Boolean = band.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleCardAreaResolved)
        Dim useFlatModeHeader As Boolean = band.Layout.NonAnimatedIsBorderStyleVisible(band.BorderStyleHeaderResolved)
        Dim showCaption As Boolean = band.CardSettings.ShowCaption

        Dim mergedLabels As Boolean = band.CardSettings.Style = CardStyle.MergedLabels
        ' The local copy of the first-row flag hides the field of the same name inside this
        ' method.
        Dim firstCardAreaRow As Boolean = Me.InFirstCardAreaRow

        ' Vertically, every cell after the first moves up a pixel to share the border of the
        ' cell above. The first cell moves up only in certain combinations. Example: caption
        ' hidden, first card-area row, no row or card-area border, a visible header with a
        ' visible border and zero vertical card spacing gives Y-1 and Height+1.
        If useFlatModeSpacing Then
            If isFirstCol = False Then
                ' Shift up to overlap the cell above
                rect.Y -= 1
                rect.Height += 1
            ElseIf showCaption = False Then
                If firstCardAreaRow AndAlso useFlatMode3D = False AndAlso useFlatModeCardArea = False Then
                    If useFlatModeHeader = False OrElse band.HeaderVisible = False Then
                        ' Do Nothing: The cell will overlap the row border
                    Else
                        ' Shift down to cover the header
                        If band.CardSpacingVertical <> 0 Then
                            ' Do Nothing: The cell will overlap the row border
                        Else
                            rect.Y -= 1
                            rect.Height += 1
                        End If
                    End If
                Else
                    ' showCaption is always False in this branch, so here a visible row border
                    ' or zero vertical spacing decides whether the first cell moves up.
                    If showCaption = False AndAlso useFlatMode3D = False AndAlso band.CardSpacingVertical <> 0 Then
                        ' Do Nothing: The cell will overlap the row border
                    Else
                        ' Shift down to overlap the row border
                        rect.Y -= 1
                        rect.Height += 1
                    End If
                End If
            Else
                ' Do Nothing: The cell will overlap the row border
            End If
        End If

        ' Horizontally, the left edge moves one pixel unless the header border is invisible
        ' and labels are not merged. The right edge then grows depending on whether this card
        ' is in the last card-area column.
        If useFlatModeSpacingCardHorz Then
            ' Shift left to cover the label and the cell border
            If useFlatModeHeader = False AndAlso mergedLabels = False Then
                ' Do Nothing: The cell will overlap the label
            Else
                rect.X -= 1
                rect.Width += 1
            End If

            ' For the last column, a visible row border always extends the cell right. A
            ' visible card-area border extends it only when horizontal card spacing is zero.
            If Me.InLastCardAreaCol Then
                If useFlatMode3D OrElse useFlatModeCardArea AndAlso 0 = band.CardSpacingHorizontal Then
                    ' Shift right to overlap the cell border
                    rect.Width += 1
                Else
                    ' Do Nothing: The cell will overlap the flat or 3D border
                End If
            Else
                ' Inner columns extend right with a visible row border. Without one, they
                ' extend only when labels are unmerged, the card area has no border, the
                ' header border is visible and horizontal spacing is zero.
                If useFlatMode3D Then
                    ' Shift right to overlap the flat or 3D border
                    rect.Width += 1
                Else
                    ' We are in flat mode and we have a column which is not the last one
                    If mergedLabels = False AndAlso useFlatModeCardArea = False Then
                        If useFlatModeHeader AndAlso 0 = band.CardSpacingHorizontal Then
                            ' header is a flat border and we don't have a card area flat border
                            ' so shift right to overlap the flat header border
                            rect.Width += 1
                        Else
                            ' Do Nothing: The cell will overlap the flat or 3D border
                        End If
                    End If
                End If
            End If
        End If

        ' always show the top most border
        If useFlatModeSpacingCardVert Then
            ' Only the cell whose header matched the header found for this row gets one extra
            ' pixel of height.
            If isOverrideHeader Then
                ' Shift down to overlap the highlight(ed) top border
                rect.Height += 1
            End If
        End If
    End Sub

#End Region

#Region "Draw Methods"

    ''' <summary>
    ''' Overrides UIElement.InitAppearance
    ''' </summary>
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' Appearance comes entirely from the row's resolved appearance, so row-level settings
        ' colour this element.
        Me.Row.ResolveAppearance(appearance, requestedProps)
    End Sub

#End Region

#Region "BorderStyle"

    ''' <summary>
    ''' Border style.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle As UIElementBorderStyle
        Get
            ' Cards report no border here. The cell adjustments in AdjustCardCellRect take
            ' care of the edges instead.
            If Me.Row.IsCard Then
                Return UIElementBorderStyle.None
            End If

            Return Me.Row.Band.BorderStyleRowResolved
        End Get
    End Property

#End Region

#Region "DrawsFocusRect"

    ''' <summary>
    ''' Implemented by derived classes.
    ''' </summary>
    Protected Overrides ReadOnly Property DrawsFocusRect As Boolean
        Get
            Dim gridRow As UltraGridRow = Me.Row

            ' A focus rectangle is drawn only for the active row when no cell is active. The
            ' row's scroll regions must also be the grid's active row and column scroll
            ' regions.
            If Not gridRow.IsActiveRow OrElse gridRow.Band.Layout.ActiveCell IsNot Nothing Then
                Return False
            End If

            ' Draw focus rect if it's in an active and focused scroll region
            Dim rsr As RowScrollRegion = TryCast(Me.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            Dim csr As ColScrollRegion = TryCast(Me.GetContext(GetType(ColScrollRegion)), ColScrollRegion)
            Return rsr Is gridRow.Layout.Grid.ActiveRowScrollRegion AndAlso csr Is gridRow.Layout.Grid.ActiveColScrollRegion
        End Get
    End Property

#End Region

#Region "BorderSides"

    ''' <summary>
    ''' Determine whether the cell has borders on all four sides.
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides As System.Windows.Forms.Border3DSide
        Get
            ' All four sides are reported regardless of row type.
            Return Border3DSide.All
        End Get
    End Property

#End Region

#Region "DrawBackColor"

    ' Overrode DrawBackColor method to avoid drawing in card-area.
    ''' <summary>
    ''' Draws the background color on the element.
    ''' </summary>
    ''' <param name="drawParams">Additional draw parameters</param>
    ''' <remarks>
    ''' <p class="body">This method draws the background color on the element. This method uses the Rect property of the UIElement as the boundaries for the background color.</p>
    ''' <p class="body">This method should not be called directly. Instead, it should be invoked in an override of the UIElement.Draw method of a class that inherits from the UIElement class.</p>
    ''' </remarks>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' Card rows skip the back colour so that the card area behind them is not painted
        ' over.
        If Me.Row.IsCard Then
            Return
        End If

        MyBase.DrawBackColor(drawParams)
    End Sub

#End Region


#Region "DrawImageBackground"

    ' Overrode DrawImageBackground to avoid drawing in card-area.
    ''' <summary>
    ''' Draws image background
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method draws the image background of the UIElement using the ImageBackground property of the appropriate UIElementRole.</p>
    ''' <p class="body">This method should not be called directly. Instead, it should be invoked in an override of the UIElement.Draw method of a class that inherits from the UIElement class.</p>
    ''' </remarks>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' The image background is skipped for cards for the same reason as the back colour.
        If Me.Row.IsCard Then
            Return
        End If

        MyBase.DrawImageBackground(drawParams)
    End Sub

#End Region

#Region "Adjustment Handling"

    ''' <summary>
    ''' Indicates if the element can be adjusted (e.g. row resizing).
    ''' </summary>
    Public Overrides ReadOnly Property Adjustable As Boolean
        Get
            ' Resizing is refused for fixed-height rows and when the band allows row sizing
            ' only from the row selectors.
            Return Not (Me.Row.IsFixedHeight OrElse RowSizingArea.RowSelectorsOnly = Me.Row.Band.RowSizingAreaResolved)
        End Get
    End Property

    ''' <summary>
    ''' Returns a cursor for the element.
    ''' </summary>
    ''' <param name="point">The current position of the mouse cursor within the element.</param>
    ''' <returns>A Cursor object. Used to display the mouse cursor when the cursor is over a resized element.</returns>
    Public Overrides Function GetAdjustableCursor(ByVal point As Point) As Cursor
        ' Only vertical sizing is offered, so the north-south cursor is used whenever up/down
        ' adjustment is supported.
        If Me.SupportsUpDownAdjustments Then
            Return Cursors.SizeNS
        End If

        ' The row cell area only supports vertical resizing, so return Nothing
        ' instead of the base implementation's sizing cursors.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the range to enforce on adjustments.
    ''' </summary>
    ''' <param name="point">The current position of the mouse cursor within the element.</param>
    ''' <param name="range">An UIElementAdjustmentRangeParams object reference.</param>
    Public Overrides Sub GetAdjustmentRange(ByVal point As Point, ByRef range As UIElementAdjustmentRangeParams)
        ' The base range is filled first. Each early return below keeps the base values.
        MyBase.GetAdjustmentRange(point, range)

        If Not Me.SupportsUpDownAdjustments Then
            Return
        End If

        Dim gridRow As UltraGridRow = Me.Row
        Dim band As UltraGridBand = Me.Row.Band

        If gridRow IsNot Nothing AndAlso band IsNot Nothing Then
            ' Rows with fixed sizing can't be resized.
            If band.IsRowSizingFixed Then
                Return
            End If

            ' The adjustment bar spans the whole data area horizontally, while the drag limits
            ' come from the intersection region and the minimum height.
            Dim dataAreaRect As Rectangle = Me.GetAncestor(GetType(DataAreaUIElement)).Rect

            Dim rowcolIntersectionRect As Rectangle = Me.GetAncestor(GetType(RowColRegionIntersectionUIElement)).Rect

            Dim minimumRowHeight As Integer = gridRow.MinRowHeight

            If Me.Rect.Height > minimumRowHeight Then
                ' Example: top 100, height 40, minimum 20 and intersection bottom 300 give
                ' -Min(200, 20) = -20, so the row can shrink by 20. A row already at or below
                ' its minimum cannot shrink.
                range.maxDeltaUp = -Math.Min(rowcolIntersectionRect.Bottom - Me.Rect.Top, Me.Rect.Height - minimumRowHeight)
            Else
                range.maxDeltaUp = 0
            End If

            ' Continuing the example: bottom 140 gives 300-140-1 = 159 pixels of growth. The
            ' value never goes below zero.
            range.maxDeltaDown = Math.Max(0, rowcolIntersectionRect.Bottom - Me.Rect.Bottom - 1)

            range.upDownAdjustmentBar.X = dataAreaRect.Left
            range.upDownAdjustmentBar.Width = dataAreaRect.Width
        End If
    End Sub

    ''' <summary>
    ''' Called when the element is being resized to resize the element to its relative delta.
    ''' </summary>
    ''' <param name="delta">Indicates how much the element has been resized by since the resize operation started.</param>
    Public Overrides Sub ApplyAdjustment(ByVal delta As Point)
        Dim gridRow As UltraGridRow = Me.Row

        If delta.Y <> 0 Then
            ' The delta is measured from the start of the drag, so the height is the base
            ' height plus the delta, not the current height plus the delta.
            Dim newRowHeight As Integer = gridRow.BaseHeight + delta.Y
            ' An open editor is closed before the row extent changes, so that editing does not
            ' continue in a cell whose size is being changed.
            If Me.Row.Layout.ActiveCell IsNot Nothing AndAlso Me.Row.Layout.ActiveCell.IsInEditMode Then
                Me.Row.Layout.ActiveCell.ExitEditMode()
            End If
            ' The band applies the new extent. After resizing, the row may be taller than the
            ' view, so it is scrolled back into view.
            gridRow.Band.SetRowExtent(gridRow, newRowHeight, True)

            ' Make sure the row is scrolled into view in case it is
            ' partially visible because it is taller than the viewable area.
            Dim rsr As RowScrollRegion = DirectCast(Me.Parent.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)
            If rsr IsNot Nothing Then
                rsr.ScrollRowIntoView(gridRow)
            End If
        End If
    End Sub

#End Region

#Region "InFirstCardAreaRow"

    ''' <summary>
    ''' Read by AdjustCardCellRect to choose the first cell's vertical overlap in the top row of
    ''' cards.
    ''' </summary>
    Friend Property InFirstCardAreaRow As Boolean
        Get
            Return Me.firstCardAreaRow
        End Get
        Set(ByVal value As Boolean)
            Me.firstCardAreaRow = value
        End Set
    End Property

#End Region

#Region "InLastCardAreaCol"

    ''' <summary>
    ''' Read by AdjustCardCellRect to choose whether card cells in the last column extend their
    ''' right edge.
    ''' </summary>
    Friend Property InLastCardAreaCol As Boolean
        Get
            Return Me.lastCardAreaCol
        End Get
        Set(ByVal value As Boolean)
            Me.lastCardAreaCol = value
        End Set
    End Property

#End Region

End Class
