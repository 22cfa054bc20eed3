#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Shared
Imports Infragistics.Win

#End Region

''' <summary>
''' Element representing background of the data area.
''' </summary>
Public Class DataAreaUIElement
    Inherits UIElement

#Region "Constructor"

    ''' <summary>
    ''' Initializes a new instance of the DataAreaUIElement class.
    ''' </summary>
    ''' <param name="parent">Parent element.</param>
    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

#End Region

#Region "Layout"

    ''' <summary>
    ''' Finds the layout through the nearest UltraGridUIElement ancestor, so it is only
    ''' available while this element sits inside a grid element's tree; VerifyChildElements,
    ''' PositionChildElements and both resize methods read it on every call.
    ''' </summary>
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Dim uiGrid As UltraGridUIElement = CType(Me.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement)

            Return uiGrid.Layout
        End Get
    End Property

#End Region

#Region "VerifyChildElements"

    ''' <summary>
    ''' When recursive, the work runs in three steps: a non-recursive base verify of this
    ''' element, then RefreshVisibleRows on every non-hidden row scroll region and xc on every
    ''' non-hidden column scroll region, and only then the full recursive base verify. The
    ''' regions are therefore refreshed before any child element is verified. A non-recursive
    ''' call, such as the one the Rect setter makes, skips the region refresh and goes straight
    ''' to the base verify.
    ''' </summary>
    Protected Overrides Sub VerifyChildElements(ByVal controlElement As ControlUIElementBase, ByVal recursive As Boolean)
        If recursive Then
            MyBase.VerifyChildElements(controlElement, False)

            Dim layout As UltraGridLayout = Me.Layout

            Dim scrollRegions As RowScrollRegionsCollection

            scrollRegions = layout.RowScrollRegions

            Dim rsr As RowScrollRegion
            Dim csr As ColScrollRegion
            Dim index As Integer = 0

            While index < scrollRegions.Count

                rsr = scrollRegions(index)

                ' Hidden row regions are left untouched; only visible ones rebuild their
                ' visible rows.
                If Not rsr.Hidden Then

                    rsr.RefreshVisibleRows()

                End If

                index += 1
            End While


            Dim cols As ColScrollRegionsCollection = layout.ColScrollRegions

            index = 0

            While index < cols.Count
                csr = cols(index)

                ' Same pass over the column regions: xc is called only on regions that are not
                ' hidden.
                If Not csr.Hidden Then
                    csr.xc()
                End If

                index += 1
            End While
        End If

        ' Runs in both cases; for a recursive call it is the second base call, made after the
        ' region refresh above.
        MyBase.VerifyChildElements(controlElement, recursive)

    End Sub

#End Region

#Region "PositionChildElements"

    ''' <summary>
    ''' Positions child elements.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()

        ' before positioning elements reposition / resize all scroll regions
        '
        ResizeRowScrollRegions()
        ' Row regions are laid out top to bottom from Rect.Top and column regions left to
        ' right from Rect.Left, with the last visible one of each stretched to fill the rest.
        ResizeColScrollRegions()

        Dim layout As UltraGridLayout = Me.Layout

        ' cache references
        '
        Dim childElements As UIElementsCollection = Me.ChildElements

        ' Because we explicitly manage the child elements, and said childElements
        ' collection contains all of our child elements, clear out the private field
        ' containing the non-explicit collection of child elements...
        childElementsCollection = Nothing

        ' Called on the column region collection after the old child collection is detached
        ' and before any element is placed.
        layout.ColScrollRegions.ye()

        ' Get the grid area rect
        '
        Dim rectDataArea As Rectangle = RectInsideBorders


        ' create a row col reg intersect elem for every visible scrollable region
        '
        ' this includes adding appropriate splitter and scrollbar elements
        ' for those row col region intersections that are not the first
        '
        Dim rsr As RowScrollRegion
        Dim csr As ColScrollRegion

        Dim previousRowRegion As RowScrollRegion = Nothing
        Dim previousColRegion As ColScrollRegion = Nothing

        ' The last visible regions get the full remaining height or width. Apart from regions
        ' cut off at the edge, they are the only ones that can carry a scrollbar.
        Dim lastRowRegion As RowScrollRegion = CType(layout.RowScrollRegions.LastVisibleRegion, RowScrollRegion)

        Dim lastColRegion As ColScrollRegion = CType(layout.ColScrollRegions.LastVisibleRegion, ColScrollRegion)

        ' If grid is printing, only use the first regions
        If layout.Grid.IsPrinting Then
            ' Printing uses only the first row and column region, whether or not they are
            ' hidden. It places a single intersection element with no splitters, split boxes
            ' or scrollbars, then returns.
            rsr = layout.RowScrollRegions(0)
            csr = layout.ColScrollRegions(0)

            Dim intersectPrinting As RowColRegionIntersectionUIElement = Nothing
            ' An existing intersection element is pulled out of the old child collection and
            ' reused; a new one is made only when none is left.
            intersectPrinting = CType(UIElement.ExtractExistingElement(childElements, GetType(RowColRegionIntersectionUIElement), True), RowColRegionIntersectionUIElement)

            If intersectPrinting Is Nothing Then
                intersectPrinting = New RowColRegionIntersectionUIElement(Me)
            End If

            intersectPrinting.bxl(rsr, csr)

            Me.ChildElements.Add(intersectPrinting)

            Dim rectInside As Rectangle = Me.RectInsideBorders
            Dim rectThis As Rectangle = rectInside

            ' Moves the inside rectangle to the regions' origins and sizes it to their
            ' extents. For example, an inside rect at (2,2) with both origins 2 and extents
            ' 300 by 200 gives (2,2,300,200) before it is clipped to the inside rect.
            rectThis.Offset(csr.Origin - rectInside.Left, _
                rsr.Origin - rectInside.Top)

            rectThis.Width = csr.Extent
            rectThis.Height = rsr.Extent

            rectThis.Intersect(rectInside)

            intersectPrinting.Rect = rectThis
            Return
        End If

        ' Each visible row region is paired with every visible column region that starts left
        ' of the right edge, in collection order, so intersections are added row by row.
        Dim i As Integer = 0
        While i < layout.RowScrollRegions.Count

            rsr = layout.RowScrollRegions(i)
            If Not rsr.Hidden Then
                ' Row regions run top to bottom, so once one starts at or below the bottom
                ' edge, none after it can be shown and the loop stops.
                If rsr.Origin >= rectDataArea.Bottom Then
                    Exit While
                End If

                ' only label the last one, in case we are clipped in half
                Dim isLastRowOfData As Boolean = False
                Dim rsrNext As RowScrollRegion = Nothing

                If i + 1 < layout.RowScrollRegions.Count Then
                    rsrNext = layout.RowScrollRegions(i + 1)
                End If

                ' A region whose successor starts past the bottom is treated as last. This
                ' partly shown region then takes the remaining height and the column
                ' scrollbars.
                If Not rsrNext Is Nothing AndAlso rsrNext.Origin >= rectDataArea.Bottom Then
                    isLastRowOfData = True
                End If

                ' reset the previous col region for this row
                previousColRegion = Nothing
                Dim j As Integer = 0
                While j < layout.ColScrollRegions.Count

                    csr = layout.ColScrollRegions(j)
                    ' Column regions past the right edge are skipped rather than ending the
                    ' loop; hidden ones are skipped too, and previousColRegion keeps pointing
                    ' at the last one placed.
                    If Not csr.Hidden AndAlso csr.Origin < rectDataArea.Right Then

                        Dim isLastColOfData As Boolean = False

                        Dim csrNext As ColScrollRegion = Nothing

                        If j + 1 < layout.ColScrollRegions.Count Then
                            csrNext = layout.ColScrollRegions(j + 1)
                        End If

                        If Not csrNext Is Nothing AndAlso csrNext.Origin >= rectDataArea.Right Then
                            isLastColOfData = True
                        End If

                        ' previousRowRegion is Nothing for the first visible row, and
                        ' previousColRegion is Nothing for the first column of each row.
                        ' AddRowColRegionIntersect uses these to add column splitters only
                        ' along the top row and row splitters only down the first column.
                        AddRowColRegionIntersect(childElements, _
                            rsr, csr, previousRowRegion, previousColRegion, (isLastRowOfData OrElse lastRowRegion Is rsr), (isLastColOfData OrElse lastColRegion Is csr))


                        ' make the last col reg this one
                        previousColRegion = csr
                    End If

                    j += 1
                End While

                previousRowRegion = rsr
            End If

            i += 1
        End While

        ' If no intersect element was added above, initialize
        ' the first element here.
        '
        If Nothing Is childElementsCollection Then
            ' Returns Nothing without adding anything when either collection has no visible
            ' region.
            AddRowColRegionIntersect(childElements, _
                CType(layout.RowScrollRegions.FirstVisibleRegion, RowScrollRegion), _
                CType(layout.ColScrollRegions.FirstVisibleRegion, ColScrollRegion), _
                Nothing, _
                Nothing, _
                True, _
                True)
        End If


        ' place a splitter intersection for every pair of row and col splitter bars
        '
        i = 0
        ' With m row splitter bars and n column splitter bars this adds m times n intersection
        ' elements, one where each horizontal bar crosses each vertical bar. For example, two
        ' row regions and three column regions give one row bar, two column bars and two
        ' intersections.
        While i < childElementsCollection.Count

            If childElementsCollection(i).GetType() Is GetType(RowSplitterBarUIElement) Then

                Dim j As Integer = 0
                While j < childElementsCollection.Count

                    If childElementsCollection(j).GetType() Is GetType(ColSplitterBarUIElement) Then

                        Dim splitterIntersect As SplitterIntersectionUIElement

                        splitterIntersect = CType(UIElement.ExtractExistingElement(childElements, GetType(SplitterIntersectionUIElement), True), SplitterIntersectionUIElement)
                        If splitterIntersect Is Nothing Then
                            ' The column bar is passed before the row bar, both to the
                            ' constructor and to Initialize on a reused element.
                            splitterIntersect = New SplitterIntersectionUIElement(Me, CType(childElementsCollection(j), SplitterUIElement), CType(childElementsCollection(i), SplitterUIElement))
                        Else
                            splitterIntersect.Initialize(CType(childElementsCollection(j), SplitterUIElement), CType(childElementsCollection(i), SplitterUIElement))
                        End If

                        Me.ChildElements.Add(splitterIntersect)
                    End If

                    j += 1
                End While

            End If

            i += 1
        End While

        ' dispose the old elements that were not reused
        For Each element As UIElement In childElements
            ' Whatever is still in the old collection was not extracted for reuse above, so it
            ' is disposed here; every element that was kept has already been added to the new
            ' collection.
            If Not (element Is Nothing) Then
                element.Dispose()
            End If
        Next element

    End Sub

    ''' <summary>
    ''' Adds one intersection element for the given row and column region pair. It also adds
    ''' whichever splitter bar, split box, scrollbars and scrollbar corner belong to that cell,
    ''' reusing an element of each type from the old collection where one is left. The
    ''' intersection's final Rect is what remains after splitters are placed outside it and
    ''' scrollbar strips are cut from its bottom and right edges.
    ''' </summary>
    Private Function AddRowColRegionIntersect(ByVal elements As UIElementsCollection, ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal prevRsr As RowScrollRegion, ByVal prevCsr As ColScrollRegion, ByVal fLastVisRow As Boolean, ByVal fLastVisCol As Boolean) As RowColRegionIntersectionUIElement
        ' Return nothing, if row region or col region is null
        '
        If rsr Is Nothing Then
            Return Nothing
        End If

        If csr Is Nothing Then
            Return Nothing
        End If

        Dim intersect As RowColRegionIntersectionUIElement = CType(UIElement.ExtractExistingElement(elements, GetType(RowColRegionIntersectionUIElement), True), RowColRegionIntersectionUIElement)


        If (intersect Is Nothing) Then
            intersect = New RowColRegionIntersectionUIElement(Me)
        End If

        ' initialize the intersect element
        intersect.bxl(rsr, csr)

        ' Add the intersect to the child elements.
        Me.ChildElements.Add(intersect)

        Dim rectInside As Rectangle = Me.RectInsideBorders

        Dim rect As Rectangle = rectInside

        rect.Offset(csr.Origin - rectInside.Left, _
                    rsr.Origin - rectInside.Top)

        ' Use width and height in case the scrollregions are not
        ' yet sized
        rect.Width = csr.Extent
        rect.Height = rsr.Extent

        'make sure we extend it to the full last/right
        If fLastVisCol Then
            ' The last visible column stretches to the inside right edge. For example, an
            ' inside Right of 500 and a rect.Left of 320 give a width of 180, even when
            ' csr.Extent is smaller.
            rect.Width = rectInside.Right - rect.Left
        End If
        If fLastVisRow Then
            rect.Height = rectInside.Bottom - rect.Top
        End If

        ' Don't let the element bleed off the edges
        '
        rect.Intersect(rectInside)

        ' Place the splitter elements
        '
        Dim splitterWidth As Int32 = 0
        Dim colSplitterBar As ColSplitterBarUIElement
        Dim rowSplitterBar As RowSplitterBarUIElement

        ' Splitter bars are placed only when the layout's grid is an UltraGrid. Otherwise
        ' splitterWidth stays 0, which also gives the split boxes below a zero size.
        If TypeOf (Me.Layout.Grid) Is UltraGrid Then

            splitterWidth = CType(Me.Layout, UltraGridLayout).SplitterBarWidth

            ' A column splitter goes only with the first visible row and a column other than
            ' the first. It sits just left of the intersection, splitterWidth wide and as tall
            ' as this whole element, so one bar serves every row.
            If prevRsr Is Nothing AndAlso Not prevCsr Is Nothing Then

                colSplitterBar = CType(UIElement.ExtractExistingElement(elements, GetType(ColSplitterBarUIElement), True), ColSplitterBarUIElement)

                If colSplitterBar Is Nothing Then
                    colSplitterBar = New ColSplitterBarUIElement(Me)
                End If

                ' The bar is tied to prevCsr, the region to its left.
                colSplitterBar.ym(prevCsr)

                Me.ChildElements.Add(colSplitterBar)

                colSplitterBar.Rect = New Rectangle(rect.Left - splitterWidth, rect.Top, splitterWidth, Me.Rect.Height)

            End If

            ' Mirror case: the first column of every row after the first gets a row splitter
            ' just above the intersection. It spans this element's full width and is tied to
            ' the region above.
            If prevCsr Is Nothing AndAlso Not prevRsr Is Nothing Then

                rowSplitterBar = CType(UIElement.ExtractExistingElement(elements, GetType(RowSplitterBarUIElement), True), RowSplitterBarUIElement)

                If rowSplitterBar Is Nothing Then
                    rowSplitterBar = New RowSplitterBarUIElement(Me)
                End If

                rowSplitterBar.caz(prevRsr)

                Me.ChildElements.Add(rowSplitterBar)

                rowSplitterBar.Rect = New Rectangle(rect.Left, rect.Top - splitterWidth, Me.Rect.Width, splitterWidth)

            End If
        End If

        ' now place the scrollbars
        Dim rectColSB As New Rectangle(0, 0, 0, 0)
        Dim rectRowSB As New Rectangle(0, 0, 0, 0)
        Dim fColSB As Boolean = False
        Dim fRowSB As Boolean = False

        ' The column scrollbar belongs only to the bottom row of intersections, and is placed
        ' when RequiresRegeneration on the column region returns True.
        fColSB = fLastVisRow AndAlso csr.RequiresRegeneration()

        If fColSB Then

            rectColSB = rect
            ' The scrollbar strip is cut from the bottom of the intersection. For example, a
            ' height of 200 and a HorizontalScrollBarHeight of 17 leave 183 for the
            ' intersection and put the strip at offset 183.
            rect.Height = rect.Height - SystemInformation.HorizontalScrollBarHeight
            rectColSB.Height = SystemInformation.HorizontalScrollBarHeight
            rectColSB.Offset(0, rect.Height)

            ' On the first column region, when the split box is shown, the leftmost
            ' splitterWidth pixels of the strip become the split box and the scrollbar starts
            ' after it.
            If prevCsr Is Nothing AndAlso csr.Layout.ColScrollRegions.IsSplitBoxVisible Then
                Dim rectColSplit As Rectangle = rectColSB
                rectColSplit.Width = splitterWidth
                rectColSB.Width = rectColSB.Width - splitterWidth
                rectColSB.Offset(splitterWidth, 0)

                Dim colSplitBox As ColSplitBoxUIElement = CType(UIElement.ExtractExistingElement(elements, GetType(ColSplitBoxUIElement), True), ColSplitBoxUIElement)

                If colSplitBox Is Nothing Then
                    colSplitBox = New ColSplitBoxUIElement(Me, csr.Layout.ColScrollRegions)
                End If
                Me.ChildElements.Add(colSplitBox)

                ' place it in the intersect
                colSplitBox.Rect = rectColSplit
            End If
        End If

        ' Likewise, the row scrollbar goes only on the last visible column, cut from the right
        ' edge of the intersection.
        fRowSB = fLastVisCol AndAlso rsr.RequiresRegeneration()

        If fRowSB Then
            rectRowSB = rect
            rect.Width = rect.Width - SystemInformation.VerticalScrollBarWidth
            rectRowSB.Width = SystemInformation.VerticalScrollBarWidth
            rectRowSB.Offset(rect.Width, 0)

            If fColSB Then
                ' When both scrollbars exist, the horizontal one is shortened so the two meet.
                ' The corner square below the vertical bar and right of the horizontal bar
                ' then gets a ScrollbarIntersectionUIElement.
                rectColSB.Width = rectColSB.Width - rectRowSB.Width

                ' create a bottom right intersect element
                Dim interSB As New Rectangle(rectColSB.Right, rectRowSB.Bottom, rectRowSB.Width, rectColSB.Height)

                Dim scrollbarIntersect As ScrollbarIntersectionUIElement = CType(UIElement.ExtractExistingElement(elements, GetType(ScrollbarIntersectionUIElement), True), ScrollbarIntersectionUIElement)

                If scrollbarIntersect Is Nothing Then
                    scrollbarIntersect = New ScrollbarIntersectionUIElement(Me)
                End If
                Me.ChildElements.Add(scrollbarIntersect)

                scrollbarIntersect.Rect = interSB
            End If

            ' Only the first visible row region gets the row split box, at the top of the
            ' vertical strip, and the vertical scrollbar is moved down below it.
            If prevRsr Is Nothing AndAlso csr.Layout.RowScrollRegions.IsSplitBoxVisible Then
                Dim rectRowSplit As Rectangle = rectRowSB
                rectRowSplit.Height = splitterWidth
                rectRowSB.Height = rectRowSB.Height - splitterWidth
                rectRowSB.Offset(0, splitterWidth)

                Dim rowSplitBox As RowSplitBoxUIElement = CType(UIElement.ExtractExistingElement(elements, GetType(RowSplitBoxUIElement), True), RowSplitBoxUIElement)

                If rowSplitBox Is Nothing Then
                    rowSplitBox = New RowSplitBoxUIElement(Me, csr.Layout.RowScrollRegions)
                End If
                Me.ChildElements.Add(rowSplitBox)

                ' place it in the intersect
                rowSplitBox.Rect = rectRowSplit
            End If
        End If

        Dim colScrollBar As ColScrollbarUIElement
        If fColSB Then

            colScrollBar = CType(UIElement.ExtractExistingElement(elements, GetType(ColScrollbarUIElement), True), ColScrollbarUIElement)

            ' create element if one wasn't found
            If colScrollBar Is Nothing Then
                colScrollBar = New ColScrollbarUIElement(Me, csr.ScrollBarInfo)
            End If

            ' A reused scrollbar is rebound to this region and its ScrollBarInfo, so an
            ' element may serve a different region from one layout pass to the next.
            colScrollBar.SetScrollRegion(csr, csr.ScrollBarInfo)

            ' add element
            Me.ChildElements.Add(colScrollBar)

            colScrollBar.Rect = rectColSB

            ' set the rect of the scrollregion to be the coordinates
            ' of the scrollbar element
            '
            csr.ScrollbarRect = rectColSB

        Else
            ' Without a column scrollbar, only the bottom-row intersection clears the region's
            ' ScrollbarRect; intersections in earlier rows never touch it.
            If Not csr Is Nothing Then
                If fLastVisRow Then
                    csr.ScrollbarRect = Rectangle.Empty
                End If
            End If
        End If

        Dim rowScrollBar As RowScrollbarUIElement
        If fRowSB Then

            rowScrollBar = CType(UIElement.ExtractExistingElement(elements, GetType(RowScrollbarUIElement), True), RowScrollbarUIElement)
            ' create element if one wasn't found
            If rowScrollBar Is Nothing Then
                rowScrollBar = New RowScrollbarUIElement(Me, rsr.ScrollBarInfo)
            End If

            rowScrollBar.AttachScrollRegion(rsr, rsr.ScrollBarInfo)

            ' add element
            Me.ChildElements.Add(rowScrollBar)

            rowScrollBar.Rect = rectRowSB

            ' set the rect of the scrollregion to be the coordinates
            ' of the scrollbar element
            '
            rsr.ScrollbarRect = rectRowSB

        Else
            ' Same rule for the row region: its ScrollbarRect is cleared only from the last
            ' visible column's intersection.
            If Not csr Is Nothing Then
                If fLastVisCol Then
                    rsr.ScrollbarRect = Rectangle.Empty
                End If
            End If
        End If


        ' The intersection gets its Rect last, after splitters were placed outside it and
        ' scrollbar strips were cut from it.
        intersect.Rect = rect
        Return intersect

    End Function

#End Region

#Region "Rect"

    Protected Overloads Overrides ReadOnly Property ClipSelf() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Invoked to verify child elements when the element's Rect is set.
    ''' </summary>
    Public Overrides Property Rect() As Rectangle
        Get
            ' The getter returns the stored rectValue directly. The setter stores the value
            ' through the base property and then runs a non-recursive VerifyChildElements,
            ' which skips the scroll region refresh.
            Return Me.rectValue
        End Get
        Set(ByVal value As Rectangle)
            ' set the rect
            MyBase.Rect = value

            ' verify child elements
            Me.VerifyChildElements(Me.ControlElement, False)
        End Set
    End Property

#End Region

#Region "ResizeScrollRegions"

    ''' <summary>
    ''' Lays out the visible row regions top to bottom from Rect.Top, with a splitter gap after
    ''' each, and gives the last visible one whatever height is left. For example, with a height
    ''' of 300, a splitter of 4 and extents 100 and 50: the first gets Top and 100, and total
    ''' becomes 104. The second sees a total of 154 and gets 50 + 300 - 154 = 196 at Top + 104,
    ''' so 100 + 4 + 196 fills all 300.
    ''' </summary>
    Protected Sub ResizeRowScrollRegions()
        Dim layout As UltraGridLayout = Me.Layout

        Dim top As Integer = Rect.Top
        Dim total As Integer = 0
        Dim splitterWidth As Integer = layout.SplitterBarWidth

        Dim row As RowScrollRegion

        For Each row In layout.RowScrollRegions

            If row.Hidden Then
                ' Hidden regions are zeroed at origin 0 and add nothing to the running total.
                row.SetOriginAndExtent(0, 0)
            Else
                total += row.Extent

                If row.IsLastVisibleRegion Then
                    ' total already includes this region's own extent, so the expression adds
                    ' exactly the unused height; it shrinks the region when the others
                    ' overflow the element.
                    row.SetOriginAndExtent(top, row.Extent + Me.Rect.Height - total)
                Else
                    row.SetOriginAndExtent(top, row.Extent)
                End If

                top += row.Extent + splitterWidth
                total += splitterWidth
            End If
        Next row

    End Sub

    ''' <summary>
    ''' Same scheme horizontally: left to right from Rect.Left, with a splitter gap after each
    ''' visible column region and the remaining width going to the last visible one.
    ''' </summary>
    Protected Sub ResizeColScrollRegions()

        Dim layout As UltraGridLayout = Me.Layout

        Dim left As Integer = Rect.Left
        Dim total As Integer = 0
        Dim splitterWidth As Integer = layout.SplitterBarWidth

        Dim col As ColScrollRegion
        For Each col In layout.ColScrollRegions

            If col.Hidden Then
                col.SetOriginAndExtent(0, 0)
            Else
                total += col.Extent

                If col.IsLastVisibleRegion Then
                    ' For example, with a width of 400, a splitter of 4 and extents 150 and
                    ' 200, total is 154 and then 354, so the last region gets 200 + 400 - 354
                    ' = 246 at Left + 154.
                    col.SetOriginAndExtent(left, col.Extent + Me.Rect.Width - total)
                Else
                    col.SetOriginAndExtent(left, col.Extent)
                End If

                left += col.Extent + splitterWidth
                total += splitterWidth

            End If
        Next col

    End Sub

#End Region

#Region "Don't Draw Background"

    ''' <summary>
    ''' Both background overrides are empty, so this element paints no back color or image of
    ''' its own.
    ''' </summary>
    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
    End Sub

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
    End Sub

#End Region

#Region "Don't Draw Border"

    ''' <summary>
    ''' Always returns BorderStyle.None.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.None
        End Get
    End Property

    ''' <summary>
    ''' Always returns None.
    ''' </summary>
    Public Overrides ReadOnly Property BorderSides() As Border3DSide
        Get
            ' Zero means no border sides, matching the None border style.
            Return 0
        End Get
    End Property

#End Region

End Class
