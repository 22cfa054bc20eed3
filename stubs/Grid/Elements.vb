' Stands in for the grid's UI elements that no file holds: the region intersections with their
' headers and rows, the row and row selector, headers, caption, group-by box, splitters and boxes.
Imports System.Drawing
Imports System.Windows.Forms

' The part of the data area where one row scroll region meets one column scroll region.
Public Class RowColRegionIntersectionUIElement
    Inherits UIElement

    Private _rowScrollRegion As RowScrollRegion
    Private _colScrollRegion As ColScrollRegion

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Friend Sub bxl(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion)
        If rsr IsNot Me._rowScrollRegion OrElse csr IsNot Me._colScrollRegion Then Me.DirtyChildElements(False)
        Me._rowScrollRegion = rsr
        Me._colScrollRegion = csr
    End Sub

    Public ReadOnly Property RowScrollRegion() As RowScrollRegion
        Get
            Return Me._rowScrollRegion
        End Get
    End Property

    Public ReadOnly Property ColScrollRegion() As ColScrollRegion
        Get
            Return Me._colScrollRegion
        End Get
    End Property

    Public Overrides Function GetContext(ByVal type As Type, ByVal checkParentElementContexts As Boolean) As Object
        If type IsNot Nothing Then
            If type.IsInstanceOfType(Me._rowScrollRegion) Then Return Me._rowScrollRegion
            If type.IsInstanceOfType(Me._colScrollRegion) Then Return Me._colScrollRegion
        End If
        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

    Protected Overrides ReadOnly Property ClipChildren() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property ClipRectChildren() As Rectangle
        Get
            Return Me.Rect
        End Get
    End Property

    ' The band's headers across the top, then one row element per visible row.
    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim rsr As RowScrollRegion = Me._rowScrollRegion
        If rsr Is Nothing OrElse Me._colScrollRegion Is Nothing OrElse rsr.Layout.Bands.Count = 0 Then
            Me.DisposeAll(old)
            Return
        End If
        Dim layout As UltraGridLayout = rsr.Layout
        Dim band As UltraGridBand = layout.BandZero
        Dim rect As Rectangle = Me.Rect
        Dim headerHeight As Integer = band.HeaderAreaHeight
        If headerHeight > 0 Then
            Dim headers As BandHeadersUIElement = CType(UIElement.ExtractExistingElement(old, GetType(BandHeadersUIElement), True), BandHeadersUIElement)
            If headers Is Nothing Then headers = New BandHeadersUIElement(Me)
            headers.SetBandContext(band, False, layout.Rows)
            headers.Rect = New Rectangle(rect.X, rect.Y, rect.Width, headerHeight)
            headers.DirtyChildElements(False)
            Me.ChildElements.Add(headers)
        End If
        rsr.RefreshVisibleRows()
        For i As Integer = 0 To rsr.VisibleRows.Count - 1
            Dim visRow As VisibleRow = rsr.VisibleRows(i)
            Dim rowRect As New Rectangle(rect.X, rsr.Origin + visRow.GetOrigin(), rect.Width, visRow.Row.TotalHeight)
            If rowRect.Top >= rect.Bottom Then Exit For
            Dim element As RowUIElement = Nothing
            For j As Integer = 0 To old.Count - 1
                Dim candidate As RowUIElement = TryCast(old(j), RowUIElement)
                If candidate IsNot Nothing AndAlso candidate.Row Is visRow.Row Then
                    element = candidate
                    old.RemoveAt(j)
                    Exit For
                End If
            Next
            If element Is Nothing Then element = CType(UIElement.ExtractExistingElement(old, GetType(RowUIElement), True), RowUIElement)
            If element Is Nothing Then element = New RowUIElement(Me)
            element.Initialize(visRow.Row)
            element.Rect = rowRect
            element.DirtyChildElements(False)
            Me.ChildElements.Add(element)
        Next
        Me.DisposeAll(old)
    End Sub

    Private Sub DisposeAll(ByVal elements As UIElementsCollection)
        For Each element As UIElement In elements
            element.Dispose()
        Next
        elements.Clear()
    End Sub

    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        Dim back As Color = Me.Control.BackColor
        Dim grid As UltraGridBase = TryCast(Me.Control, UltraGridBase)
        If grid IsNot Nothing Then
            Dim appData As New AppearanceData()
            grid.DisplayLayout.InitAppearanceHolder(appData, New AppearanceRequest(GetType(UltraGridLayout), AppearancePropFlags.BackColor))
            If Not appData.BackColor.IsEmpty Then back = appData.BackColor
        End If
        Using brush As New SolidBrush(back)
            drawParams.Graphics.FillRectangle(brush, Rectangle.Intersect(Me.Rect, drawParams.InvalidRect))
        End Using
    End Sub
End Class

' One row in a region intersection: the pre-row area, the row selector and the cell area.
Public Class RowUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Friend Sub Initialize(ByVal row As UltraGridRow)
        If Me.PrimaryContext IsNot row Then Me.DirtyChildElements(False)
        Me.PrimaryContext = row
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.PrimaryContext, UltraGridRow)
        End Get
    End Property

    Public Overrides ReadOnly Property SelectableItem() As ISelectableItem
        Get
            Return Me.Row
        End Get
    End Property

    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim row As UltraGridRow = Me.Row
        Dim csr As ColScrollRegion = CType(Me.GetContext(GetType(ColScrollRegion), True), ColScrollRegion)
        If row Is Nothing OrElse csr Is Nothing Then Return
        Dim band As UltraGridBand = row.Band
        Dim rect As Rectangle = Me.Rect
        Dim left As Integer = Integer.MaxValue, right As Integer = Integer.MinValue
        Dim firstItem As HeaderBase = Nothing
        For Each vh As VisibleHeader In csr.VisibleHeaders
            If vh.Header.Band IsNot band Then Continue For
            If vh.Header.FirstItem Then firstItem = vh.Header
            left = Math.Min(left, vh.Header.GetRectPos(csr, False))
            right = Math.Max(right, vh.Header.GetOrigin(csr, True) + vh.Header.Extent)
        Next
        If band.PreRowAreaExtent > 0 Then
            Dim preRow As PreRowAreaUIElement = CType(UIElement.ExtractExistingElement(old, GetType(PreRowAreaUIElement), True), PreRowAreaUIElement)
            If preRow Is Nothing Then preRow = New PreRowAreaUIElement(Me)
            preRow.Rect = New Rectangle(csr.Origin - csr.Position + band.GetOrigin(), rect.Y, band.PreRowAreaExtent, rect.Height)
            Me.ChildElements.Add(preRow)
        End If
        If firstItem IsNot Nothing AndAlso band.RowSelectorExtent > 0 Then
            Dim selector As RowSelectorUIElement = CType(UIElement.ExtractExistingElement(old, GetType(RowSelectorUIElement), True), RowSelectorUIElement)
            If selector Is Nothing Then selector = New RowSelectorUIElement(Me)
            selector.Rect = New Rectangle(firstItem.GetOrigin(csr, True), rect.Y, band.RowSelectorExtent, rect.Height)
            Me.ChildElements.Add(selector)
        End If
        If right > left Then
            Dim cellArea As RowCellAreaUIElement = CType(UIElement.ExtractExistingElement(old, GetType(RowCellAreaUIElement), True), RowCellAreaUIElement)
            If cellArea Is Nothing Then cellArea = New RowCellAreaUIElement(Me)
            cellArea.PrimaryContext = row
            cellArea.Rect = New Rectangle(left, rect.Y, right - left, rect.Height)
            cellArea.DirtyChildElements(False)
            Me.ChildElements.Add(cellArea)
        End If
        For Each element As UIElement In old
            element.Dispose()
        Next
    End Sub
End Class

' The box left of a row: an arrow marks the active row, a pencil a row with uncommitted changes.
Public Class RowSelectorUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)
        End Get
    End Property

    Public Overrides ReadOnly Property SelectableItem() As ISelectableItem
        Get
            Return Me.Row
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.RaisedSoft
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim row As UltraGridRow = Me.Row
        Dim request As New AppearanceRequest(GetType(RowSelectorUIElement), requestedProps)
        If row IsNot Nothing Then row.Band.ResolveHeaderAppearance(appearance, request)
        If row IsNot Nothing Then row.Layout.ResolveDefaultAppearance(appearance, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.ControlText, True)
        requestedProps = request.UnresolvedProps
    End Sub

    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim row As UltraGridRow = Me.Row
        If row Is Nothing Then Return
        Dim r As Rectangle = Me.RectInsideBorders
        Dim cx As Integer = r.X + r.Width \ 2, cy As Integer = r.Y + r.Height \ 2
        Dim color As Color = drawParams.AppearanceData.ForeColor
        Using brush As New SolidBrush(If(color.IsEmpty, SystemColors.ControlText, color))
            If row.DataChanged Then
                drawParams.Graphics.FillRectangle(brush, cx - 3, cy - 1, 7, 3)
            ElseIf row.IsActiveRow Then
                drawParams.Graphics.FillPolygon(brush, New Point() {New Point(cx - 2, cy - 4), New Point(cx + 2, cy), New Point(cx - 2, cy + 4)})
            End If
        End Using
    End Sub
End Class

' The caption of a header; the mouse over it is over the header (MouseEnterElement, selection).
Public Class HeaderTextUIElement
    Inherits TextUIElement

    Friend Sub New(ByVal parent As UIElement, ByVal text As String)
        MyBase.New(parent, text)
    End Sub

    Public Overrides ReadOnly Property SelectableItem() As ISelectableItem
        Get
            Return Me.Parent.SelectableItem
        End Get
    End Property
End Class

' A column, group or band header: its caption, and the sort indicator of a sorted column.
Public Class HeaderUIElement
    Inherits UIElement

    Private Const IndicatorWidth As Integer = 12

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Friend Sub InitializeHeader(ByVal header As HeaderBase)
        If Me.PrimaryContext IsNot header Then Me.DirtyChildElements(False)
        Me.PrimaryContext = header
    End Sub

    Public ReadOnly Property Header() As HeaderBase
        Get
            Return CType(Me.PrimaryContext, HeaderBase)
        End Get
    End Property

    Public Overrides ReadOnly Property SelectableItem() As ISelectableItem
        Get
            Return Me.Header
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.Header.Band.BorderStyleHeaderResolved
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.Header.ResolveAppearance(appearance, requestedProps)
    End Sub

    Private ReadOnly Property SortIndicator() As SortIndicator
        Get
            Dim column As UltraGridColumn = Me.Header.Column
            Return If(column Is Nothing, SortIndicator.None, column.SortIndicator)
        End Get
    End Property

    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim text As HeaderTextUIElement = CType(UIElement.ExtractExistingElement(old, GetType(HeaderTextUIElement), True), HeaderTextUIElement)
        If text Is Nothing Then text = New HeaderTextUIElement(Me, Me.Header.Caption)
        text.Text = Me.Header.Caption
        Dim rect As Rectangle = Me.RectInsideBorders
        Me.Header.AdjustContentRect(rect)
        Dim sort As SortIndicator = Me.SortIndicator
        If sort = SortIndicator.Ascending OrElse sort = SortIndicator.Descending Then rect.Width -= IndicatorWidth
        text.Rect = rect
        Me.ChildElements.Add(text)
    End Sub

    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim sort As SortIndicator = Me.SortIndicator
        If sort <> SortIndicator.Ascending AndAlso sort <> SortIndicator.Descending Then Return
        Dim r As Rectangle = Me.RectInsideBorders
        Dim cx As Integer = r.Right - IndicatorWidth \ 2 - 2, cy As Integer = r.Y + r.Height \ 2
        Dim points As Point() = If(sort = SortIndicator.Ascending, _
            New Point() {New Point(cx - 4, cy + 2), New Point(cx + 4, cy + 2), New Point(cx, cy - 3)}, _
            New Point() {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 3)})
        drawParams.Graphics.FillPolygon(SystemBrushes.ControlDark, points)
    End Sub

    Private ReadOnly Property SortsOnClick() As Boolean
        Get
            Dim action As HeaderClickAction = Me.Header.Band.HeaderClickActionResolved
            Return TypeOf Me.Header Is ColumnHeader AndAlso (action = HeaderClickAction.SortSingle OrElse action = HeaderClickAction.SortMulti)
        End Get
    End Property

    Protected Overrides Function OnMouseDown(ByVal e As MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        If e.Button <> MouseButtons.Left OrElse Not Me.SortsOnClick Then Return False
        Dim cell As UltraGridCell = Me.Header.Band.Layout.ActiveCell
        If cell IsNot Nothing AndAlso cell.IsInEditMode Then cell.ExitEditMode()
        captureMouseForElement = Me
        Me._pressed = True
        Return True
    End Function

    Private _pressed As Boolean

    ' The header captures the mouse on the down; the first release over it counts as the click.
    Protected Overrides Function OnMouseUp(ByVal e As MouseEventArgs) As Boolean
        Dim pressed As Boolean = Me._pressed
        Me._pressed = False
        If pressed AndAlso e.Button = MouseButtons.Left AndAlso Me.Rect.Contains(e.Location) Then Me.SortByClick()
        Return pressed
    End Function

    ' A click on a column header sorts by it: ascending first, then the other way.
    Private Sub SortByClick()
        If Not Me.SortsOnClick Then Return
        Dim column As UltraGridColumn = Me.Header.Column
        Dim band As UltraGridBand = column.Band
        Dim multi As Boolean = band.HeaderClickActionResolved = HeaderClickAction.SortMulti AndAlso (Control.ModifierKeys And Keys.Control) = Keys.Control
        Dim sort As SortIndicator = If(column.SortIndicator = SortIndicator.Ascending, SortIndicator.Descending, SortIndicator.Ascending)
        Dim grid As UltraGrid = TryCast(band.Layout.Grid, UltraGrid)
        If grid IsNot Nothing Then
            Dim e As New BeforeSortChangeEventArgs(band, band.SortedColumns)
            grid.RaiseGridEvent(GridEventIds.BeforeSortChange, e)
            If e.Cancel Then Return
        End If
        column.SetSortIndicator(sort, Not multi)
    End Sub
End Class

' The grid's caption above the data area.
Public Class CaptionAreaUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Layout() As UltraGridLayout
        Get
            Return CType(Me.GetAncestor(GetType(UltraGridUIElement)), UltraGridUIElement).Layout
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.Solid
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim request As New AppearanceRequest(GetType(CaptionAreaUIElement), requestedProps)
        Me.Layout.ResolveCaptionAppearance(appearance, request)
        requestedProps = request.UnresolvedProps
    End Sub

    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim text As TextUIElement = CType(UIElement.ExtractExistingElement(old, GetType(TextUIElement), True), TextUIElement)
        If text Is Nothing Then text = New TextUIElement(Me, Me.Layout.Grid.Text)
        text.Text = Me.Layout.Grid.Text
        text.TextHAlign = HAlign.Center
        text.Rect = Me.RectInsideBorders
        Me.ChildElements.Add(text)
    End Sub
End Class

' The box where columns are dropped to group rows by them; it shows its prompt.
Public Class GroupByBoxUIElement
    Inherits UIElement

    Private _provider As GroupByBoxPromptProvider

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
        Me._provider = New GroupByBoxPromptProvider(Me)
    End Sub

    Friend ReadOnly Property GroupByBox() As GroupByBox
        Get
            Return CType(Me.PrimaryContext, GroupByBox)
        End Get
    End Property

    Friend Sub SetResizability(ByVal groupByBox As GroupByBox)
        Me.PrimaryContext = groupByBox
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return Me.GroupByBox.BorderStyle
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me.GroupByBox.ResolveAppearance(appearance, requestedProps)
    End Sub

    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim text As DependentTextUIElement = CType(UIElement.ExtractExistingElement(old, GetType(DependentTextUIElement), True), DependentTextUIElement)
        If text Is Nothing Then text = New DependentTextUIElement(Me, Me._provider)
        Dim rect As Rectangle = Me.RectInsideBorders
        rect.Inflate(-GroupByBox.SmallMargin, -GroupByBox.SmallMargin)
        text.Rect = rect
        Me.ChildElements.Add(text)
    End Sub
End Class

' Text taken from a provider, or the button text of a cell in a row.
Public Class DependentTextUIElement
    Inherits TextUIElement

    Private _provider As Object

    Friend Sub New(ByVal parent As UIElement, ByVal provider As Object)
        MyBase.New(parent, Nothing)
        Me._provider = provider
    End Sub

    Friend Sub InitProvider(ByVal provider As Object)
        Me._provider = provider
        Me.Invalidate()
    End Sub

    Public Overrides Property Text() As String
        Get
            Dim provider As TextProviderBase = TryCast(Me._provider, TextProviderBase)
            If provider IsNot Nothing Then Return provider.GetText(Me)
            Dim row As UltraGridRow = TryCast(Me._provider, UltraGridRow)
            Dim column As UltraGridColumn = CType(Me.GetContext(GetType(UltraGridColumn), True), UltraGridColumn)
            If row IsNot Nothing AndAlso column IsNot Nothing Then Return column.GetCellText(row)
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    Friend ReadOnly Property MultiLine() As Boolean
        Get
            Dim column As UltraGridColumn = CType(Me.GetContext(GetType(UltraGridColumn), True), UltraGridColumn)
            Return column IsNot Nothing AndAlso column.IsCellMultiLine
        End Get
    End Property

    Friend ReadOnly Property Vertical() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides ReadOnly Property WrapText() As Boolean
        Get
            Return Me.MultiLine
        End Get
    End Property
End Class

' Supplies the text of a DependentTextUIElement.
Public MustInherit Class TextProviderBase
    Private _element As UIElement

    Protected Sub New(ByVal element As UIElement)
        Me._element = element
    End Sub

    Protected ReadOnly Property Element() As UIElement
        Get
            Return Me._element
        End Get
    End Property

    Public MustOverride Function GetText(ByVal element As DependentTextUIElement) As String
End Class

Friend Class AddNewBoxTextProvider
    Inherits TextProviderBase

    Friend Text As String

    Friend Sub New(ByVal element As UIElement)
        MyBase.New(element)
    End Sub

    Public Overrides Function GetText(ByVal element As DependentTextUIElement) As String
        Return Me.Text
    End Function
End Class

' The plus/minus box of an expandable row.
Public Class ExpansionIndicatorUIElement
    Inherits Infragistics.Win.ExpansionIndicatorUIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Private ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)
        End Get
    End Property

    Public Overrides ReadOnly Property IsOpen() As Boolean
        Get
            Return Me.Row IsNot Nothing AndAlso Me.Row.IsExpanded
        End Get
    End Property

    Protected Overrides Sub Toggle()
        Dim row As UltraGridRow = Me.Row
        If row IsNot Nothing Then row.Expanded = Not row.Expanded
    End Sub
End Class

' The area under a row's cells for its preview text.
Public Class RowAutoPreviewUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement, ByVal rect As Rectangle)
        MyBase.New(parent)
        Me.Rect = rect
    End Sub

    Protected Overrides Sub PositionChildElements()
        Dim old As UIElementsCollection = Me.ChildElements
        Me.childElementsCollection = Nothing
        Dim row As UltraGridRow = CType(Me.GetContext(GetType(UltraGridRow), True), UltraGridRow)
        If row Is Nothing Then Return
        Dim text As TextUIElement = CType(UIElement.ExtractExistingElement(old, GetType(TextUIElement), True), TextUIElement)
        If text Is Nothing Then text = New TextUIElement(Me, row.Description)
        text.Text = row.Description
        text.Rect = Me.RectInsideBorders
        Me.ChildElements.Add(text)
    End Sub
End Class

' The line joining a parent row's button to its child rows' buttons in the add-new box.
Public Class ButtonConnectorUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)
        Dim r As Rectangle = Me.Rect
        drawParams.Graphics.DrawLine(SystemPens.ControlDark, r.Left, r.Top, r.Left, r.Bottom - 1)
        drawParams.Graphics.DrawLine(SystemPens.ControlDark, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
    End Sub
End Class

' The grey square where a vertical and a horizontal scrollbar meet.
Public Class ScrollbarIntersectionUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        drawParams.Graphics.FillRectangle(SystemBrushes.Control, Rectangle.Intersect(Me.Rect, drawParams.InvalidRect))
    End Sub
End Class

' The bar between two column scroll regions; dragging it moves the border between them.
Public Class ColSplitterBarUIElement
    Inherits SplitterUIElement

    Private _region As ColScrollRegion
    Private _downX As Integer

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent, True)
    End Sub

    Friend Sub ym(ByVal region As ColScrollRegion)
        Me._region = region
    End Sub

    Friend ReadOnly Property ColScrollRegion() As ColScrollRegion
        Get
            Return Me._region
        End Get
    End Property

    Protected Overrides Function OnMouseDown(ByVal e As MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        If e.Button <> MouseButtons.Left OrElse Me._region.SizingMode = SizingMode.Fixed Then Return False
        Me._downX = e.X
        captureMouseForElement = Me
        Return True
    End Function

    Protected Overrides Function OnMouseUp(ByVal e As MouseEventArgs) As Boolean
        Dim extent As Integer = Math.Max(1, Me._region.Extent + e.X - Me._downX)
        Me._region.SetOriginAndExtent(Me._region.Origin, extent)
        Me._region.Layout.DirtyScrollRegions(True)
        Return True
    End Function
End Class

' The bar between two row scroll regions.
Public Class RowSplitterBarUIElement
    Inherits SplitterUIElement

    Private _region As RowScrollRegion
    Private _downY As Integer

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent, False)
    End Sub

    Friend Sub caz(ByVal region As RowScrollRegion)
        Me._region = region
    End Sub

    Protected Overrides Function OnMouseDown(ByVal e As MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        If e.Button <> MouseButtons.Left OrElse Me._region.SizingMode = SizingMode.Fixed Then Return False
        Me._downY = e.Y
        captureMouseForElement = Me
        Return True
    End Function

    Protected Overrides Function OnMouseUp(ByVal e As MouseEventArgs) As Boolean
        Me._region.Height = Math.Max(1, Me._region.Extent + e.Y - Me._downY)
        Me._region.Layout.DirtyScrollRegions(True)
        Return True
    End Function
End Class

' Where a column splitter bar crosses a row splitter bar.
Public Class SplitterIntersectionUIElement
    Inherits UIElement

    Friend Sub New(ByVal parent As UIElement, ByVal colSplitter As SplitterUIElement, ByVal rowSplitter As SplitterUIElement)
        MyBase.New(parent)
        Me.Initialize(colSplitter, rowSplitter)
    End Sub

    Friend Sub Initialize(ByVal colSplitter As SplitterUIElement, ByVal rowSplitter As SplitterUIElement)
        Me.Rect = Rectangle.Intersect(colSplitter.Rect, rowSplitter.Rect)
    End Sub

    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        drawParams.Graphics.FillRectangle(SystemBrushes.Control, Rectangle.Intersect(Me.Rect, drawParams.InvalidRect))
    End Sub
End Class

' The box at the start of a scrollbar that splits off a new scroll region when dragged.
Public MustInherit Class SplitBoxUIElementBase
    Inherits UIElement

    Private _down As Point

    Protected Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return UIElementBorderStyle.Raised
        End Get
    End Property

    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        drawParams.Graphics.FillRectangle(SystemBrushes.Control, Rectangle.Intersect(Me.Rect, drawParams.InvalidRect))
    End Sub

    Protected Overrides Function OnMouseDown(ByVal e As MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        If e.Button <> MouseButtons.Left Then Return False
        Me._down = e.Location
        captureMouseForElement = Me
        Return True
    End Function

    Protected Overrides Function OnMouseUp(ByVal e As MouseEventArgs) As Boolean
        Me.SplitAt(e.Location, Me._down)
        Return True
    End Function

    Protected MustOverride Sub SplitAt(ByVal point As Point, ByVal down As Point)
End Class

Public Class ColSplitBoxUIElement
    Inherits SplitBoxUIElementBase

    Private _regions As ColScrollRegionsCollection

    Friend Sub New(ByVal parent As UIElement, ByVal regions As ColScrollRegionsCollection)
        MyBase.New(parent)
        Me._regions = regions
    End Sub

    Public Overrides ReadOnly Property Cursor() As Cursor
        Get
            Return Cursors.VSplit
        End Get
    End Property

    ' Splits the first region where the box was dropped.
    Protected Overrides Sub SplitAt(ByVal point As Point, ByVal down As Point)
        Dim region As ColScrollRegion = CType(Me._regions.FirstVisibleRegion, ColScrollRegion)
        If region Is Nothing Then Return
        Dim extent As Integer = point.X - region.Origin
        If extent <= 0 OrElse extent >= region.Extent Then Return
        region.Split(extent)
    End Sub
End Class

Public Class RowSplitBoxUIElement
    Inherits SplitBoxUIElementBase

    Private _regions As RowScrollRegionsCollection

    Friend Sub New(ByVal parent As UIElement, ByVal regions As RowScrollRegionsCollection)
        MyBase.New(parent)
        Me._regions = regions
    End Sub

    Public Overrides ReadOnly Property Cursor() As Cursor
        Get
            Return Cursors.HSplit
        End Get
    End Property

    Protected Overrides Sub SplitAt(ByVal point As Point, ByVal down As Point)
        Dim region As RowScrollRegion = CType(Me._regions.FirstVisibleRegion, RowScrollRegion)
        If region Is Nothing Then Return
        Dim extent As Integer = point.Y - region.Origin
        If extent <= 0 OrElse extent >= region.Extent Then Return
        region.Split(extent)
    End Sub
End Class
