#Region "Using directives"
Imports System.Drawing
#End Region ' Using directives


''' <summary>
''' Container element for one band's header area. PositionChildElements places the band header
''' bar across the top, then adds one HeaderUIElement per visible group or column header of this
''' band, taken from the column scroll region's visible headers, and places a group's columns
''' beneath its group header.
''' </summary>
Public Class BandHeadersUIElement
    Inherits UIElement


#Region "Constructors"

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

#End Region ' Constructors


#Region "Private Variables"

    ''' <summary>
    ''' Row collection handed in by SetBandContext and returned from GetContext when that exact
    ''' type is asked for; it stays Nothing until then.
    ''' </summary>
    Private bands As RowsCollection = Nothing
    ''' <summary>
    ''' When set, the band's first header is pulled left and widened by the band's offset within
    ''' the exclusive column scroll region, so its right edge does not move.
    ''' </summary>
    Private pivotOnExclusiveColScrollRegion As Boolean = False

#End Region ' Private Variables


#Region "GetContext"

    Public Overrides Function GetContext(ByVal type As System.Type, _
        ByVal checkParentElementContexts As Boolean) As Object

        ' Only an exact type match returns the stored rows, since Is compares Type identity;
        ' any other type, or no stored rows, falls through to the base lookup.
        If type IsNot Nothing Then

            If Me.bands IsNot Nothing Then
                If GetType(RowsCollection) Is type Then
                    Return Me.bands
                End If
            End If

        End If

        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

#End Region ' GetContext

#Region "Friend Methods"
    ''' <summary>
    ''' Must run before the element is positioned. Band reads PrimaryContext back as a
    ''' BandHeader, so the primary context has to be this band's header rather than the band
    ''' itself.
    ''' </summary>
    Friend Sub SetBandContext(ByVal band As UltraGridBand, ByVal pivotOnExclusiveColScrollRegion As Boolean, ByVal bands As RowsCollection)
        MyBase.PrimaryContext = band.Header
        Me.pivotOnExclusiveColScrollRegion = pivotOnExclusiveColScrollRegion
        Me.bands = bands
    End Sub

#End Region ' Friend Methods

#Region "Public Properties"

#Region "Band"

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return DirectCast(MyBase.PrimaryContext, BandHeader).Band
        End Get
    End Property

#End Region ' Band

#End Region ' Public Properties

#Region "PositionChildElements"

    Protected Overrides Sub PositionChildElements()

        ' Nothing is rebuilt without a column scroll region, and because the return happens
        ' before the child collection is reset, the previous children stay in place.
        Dim scrollRegion As ColScrollRegion = DirectCast(MyBase.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement).ColScrollRegion
        If scrollRegion Is Nothing Then
            Return
        End If

        ' The old children are set aside and the collection is dropped so ChildElements starts
        ' empty. AddBandHeaderInSpecifiedRect then pulls matching HeaderUIElement instances
        ' out of the old set for reuse instead of creating new ones.
        Dim oldChildElements As UIElementsCollection = Me.ChildElements

        Me.childElementsCollection = Nothing

        Dim headerRect As New Rectangle(0, 0, 0, 0)

        Dim isFirstBandHeaderElement As Boolean = False, _
            needsUnscrollablePad As Boolean = False
        ' Band header bar height, zero when HeaderVisible is off. Group and column rows are
        ' placed this many units below the top.
        Dim prhw As Integer = Me.Band.Header.CalcHeaderHeight()
        Dim actualIntersectionElement As RowColRegionIntersectionUIElement = DirectCast(MyBase.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
        Dim intHeaderSpacing As Integer = 0
        ' Example: an exclusive region offset of 30 plus group-by rows with a PreRowAreaExtent
        ' of 20 gives a spacing of 50, which is later used to shift the first header.
        If Me.pivotOnExclusiveColScrollRegion Then
            intHeaderSpacing = actualIntersectionElement.ColScrollRegion.GetExclusiveScrollRegionOffsetForBand(Me.Band)
            If Me.Band.Layout.Rows.IsGroupByRows Then
                intHeaderSpacing += Me.Band.PreRowAreaExtent
            End If
        End If

        ' Layout header element
        '
        If Me.Band.HeaderVisible Then
            ' In card view the header bar takes the element's whole rectangle, and the early
            ' return below skips all group and column headers.
            If Me.Band.CardView Then
                headerRect = Me.Rect
            Else
                headerRect.Y = Me.Rect.Top
                ' X includes the row selector area only when the band has row selectors. The
                ' width comes from GetRegionOrigin: the exclusive-region width less the
                ' pre-row area when such a region exists, otherwise the band extent.
                headerRect.X = Me.Band.Header.GetOrigin(scrollRegion, (Me.Band.HasRowSelectors))
                headerRect.Height = prhw
                headerRect.Width = Me.Band.Header.GetRegionOrigin(scrollRegion)

                ' Example: X 100 and width 400 with a spacing of 50 become X 50 and width 450,
                ' so the right edge stays at 500.
                If Me.pivotOnExclusiveColScrollRegion Then
                    headerRect.X -= intHeaderSpacing
                    headerRect.Width += intHeaderSpacing
                End If

                ' With header borders, the rectangle grows by one unit toward each edge it
                ' shares with the parent, so adjacent borders share a line instead of
                ' doubling. The upward growth is skipped while printing, and the extra row at
                ' the bottom overlaps the column or group headers below.
                If Me.Band.Layout.HasBorders(Me.Band.BorderStyleHeaderResolved) Then

                    If Me.Parent.Rect.Top = Me.Rect.Top Then
                        Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)
                        If grid Is Nothing OrElse grid.IsPrinting = False Then
                            headerRect.Y -= 1
                            headerRect.Height += 1
                        End If
                    End If
                    If Me.Band.ColHeadersVisibleResolved OrElse (Me.Band.GroupsDisplayed AndAlso Me.Band.GroupHeadersVisibleResolved) Then
                        headerRect.Height += 1
                    End If
                    If Me.Parent.Rect.Left = Me.Rect.Left Then
                        headerRect.X -= 1
                        headerRect.Width += 1
                    End If
                    If Me.Parent.Rect.Right = Me.Rect.Right Then
                        headerRect.Width += 1
                    End If
                End If
            End If

            Me.AddBandHeaderInSpecifiedRect(oldChildElements, GetType(HeaderUIElement), headerRect, Me.Band.Header, True)
        End If

        If Me.Band.CardView Then Return

        Dim i As Integer
        ' Visible headers of one band appear as a contiguous run. isFirstBandHeaderElement
        ' records that the run has started, so the loop stops at the first header of another
        ' band after it.
        For i = 0 To scrollRegion.VisibleHeaders.Count - 1
            Dim vh As VisibleHeader = scrollRegion.VisibleHeaders(i)

            If vh.Header Is Nothing Then Continue For

            If vh.Header.Band IsNot Me.Band Then
                ' If we've already found the band and we've hit a band that is different, we can break
                '
                If isFirstBandHeaderElement Then Exit For
                Continue For
            Else
                isFirstBandHeaderElement = True
            End If

            Dim isGroup As Boolean = False, _
                isColumn As Boolean = False

            If vh.Header.IsGroup Then
                isGroup = True
            Else
                isColumn = True
            End If

            ' Example: a band header 22 high and a group header height of 20 put a group
            ' header at Top + 22 and a column header at Top + 42.
            If isGroup Then
                headerRect.Y = Me.Rect.Top + prhw
                headerRect.Height = Me.Band.GroupHeaderHeight
            End If

            If isColumn Then
                headerRect.Y = Me.Rect.Top + prhw + Me.Band.GroupHeaderHeight
                headerRect.Height = Me.Rect.Height - (prhw + Me.Band.GroupHeaderHeight)
            End If

            headerRect.X = vh.Header.GetOrigin(scrollRegion, True)
            headerRect.Width = vh.Header.Extent
            needsUnscrollablePad = False

            ' Only the leftmost header receives the exclusive-region shift. Only it can carry
            ' the unscrollable pad, which is wanted when there is a pre-row area and no band
            ' header bar.
            If vh.Header.FirstItem Then
                If Me.pivotOnExclusiveColScrollRegion Then
                    headerRect.X -= intHeaderSpacing
                    headerRect.Width += intHeaderSpacing
                End If

                ' Apply the First item unscrollable pad only when there are no headers. If there are 
                ' headers then column UI elements will take care of the unscrollable pad.
                '
                If Me.Band.PreRowAreaExtent > 0 AndAlso (Not Me.Band.HeaderVisible) Then
                    needsUnscrollablePad = True
                End If
            End If

            ' Invisible group or column headers are not added, but a group's columns are still
            ' processed below even when the group header itself is hidden.
            Dim headerVisible As Boolean
            If vh.Header.IsGroup Then
                headerVisible = Me.Band.GroupHeadersVisibleResolved
            Else
                headerVisible = Me.Band.ColHeadersVisibleResolved
            End If

            If headerVisible Then
                ' Left-edge overlap: when printing, only non-first headers reach one unit left
                ' into their neighbour. On screen, the first header also does so when this
                ' element sits at the parent's left edge.
                If Me.Band.Layout.HasBorders(vh.Header.Band.BorderStyleHeaderResolved) Then

                    Dim grid As UltraGrid = TryCast(Me.Band.Layout.Grid, UltraGrid)

                    If grid IsNot Nothing AndAlso grid.IsPrinting Then
                        If Not vh.Header.FirstItem Then
                            headerRect.X -= 1
                            headerRect.Width += 1
                        End If
                    Else
                        If Not vh.Header.FirstItem OrElse Me.Parent.Rect.Left = Me.Rect.Left Then
                            headerRect.X -= 1
                            headerRect.Width += 1
                        End If
                    End If
                    If Me.Parent.Rect.Top = Me.Rect.Top Then
                        If grid Is Nothing OrElse grid.IsPrinting = False OrElse Me.Band.HeaderVisible Then
                            ' We are already including the header top border when printing elements 
                            ' individually.
                            '
                            headerRect.Y -= 1
                            headerRect.Height += 1
                        End If
                    End If
                End If

                Me.AddBandHeaderInSpecifiedRect(oldChildElements, GetType(HeaderUIElement), headerRect, vh.Header, needsUnscrollablePad)
            End If

            ' A group header's visible columns are laid out beneath it. headerRect still holds
            ' the group header's rectangle, including any border adjustments, and serves as
            ' the reference for each column.
            If vh.Header.IsGroup AndAlso Me.Band.ColHeadersVisibleResolved Then
                Dim columns As GroupColumnsCollection = vh.Header.Group.Columns
                If columns IsNot Nothing Then
                    Dim groupRect As New Rectangle(0, 0, 0, 0)
                    Dim j As Integer
                    For j = 0 To columns.Count - 1
                        Dim column As UltraGridColumn = columns(j)
                        If column.Hidden = False Then
                            Dim headerRegion As New Rectangle(0, 0, 0, 0)

                            column.GetHeaderRegion(groupRect, headerRegion)

                            ' Moves the column's header region right by the group header's
                            ' left edge plus the column's RelativeOrigin, and down to the
                            ' group header's bottom.
                            groupRect.Offset(headerRect.Left + column.RelativeOrigin, headerRect.Bottom)

                            ' In the first group the pre-row area is taken off the left. With
                            ' pivoting, the first column is widened by the spacing and later
                            ' columns are moved right by it; for example, a spacing of 50
                            ' widens column 0 by 50 and moves column 1 from X 200 to 250.
                            If vh.Header.FirstItem Then
                                groupRect.Offset(-Me.Band.PreRowAreaExtent, 0)

                                If Me.pivotOnExclusiveColScrollRegion Then
                                    If j = 0 Then
                                        groupRect.Width += intHeaderSpacing
                                    Else
                                        groupRect.X += intHeaderSpacing
                                    End If
                                End If
                            End If

                            ' Border overlap depends on position. At the parent's left edge
                            ' the column grows left; in any group but the first it grows
                            ' right; in the first group it grows left unless the column starts
                            ' its level.
                            If Me.Band.Layout.HasBorders(vh.Header.Band.BorderStyleHeaderResolved) Then
                                If Me.Parent.Rect.Left = Me.Rect.Left Then
                                    groupRect.X -= 1
                                    groupRect.Width += 1
                                ElseIf Not vh.Header.FirstItem Then
                                    groupRect.Width += 1
                                ElseIf Not column.FirstItemInLevel Then
                                    groupRect.X -= 1
                                    groupRect.Width += 1
                                End If

                                ' Columns grow one unit upward to share a border with whatever
                                ' is above them: the parent's top, a visible group header, or
                                ' a column on the level above.
                                If Me.Parent.Rect.Top = Me.Rect.Top OrElse _
                                    Me.Band.GroupHeadersVisibleResolved OrElse column.Level > 0 Then
                                    groupRect.Y -= 1
                                    groupRect.Height += 1
                                End If
                            End If

                            ' Only the first visible column of the group can receive the pad,
                            ' and none does when group headers are visible. Resetting the flag
                            ' keeps the pad off later columns.
                            Me.AddBandHeaderInSpecifiedRect(oldChildElements, GetType(HeaderUIElement), groupRect, column.Header, If(Me.Band.GroupHeadersVisibleResolved, False, needsUnscrollablePad))
                            needsUnscrollablePad = False
                        End If
                    Next j
                End If
            End If
        Next i
    End Sub

#End Region ' PositionChildElements

#Region "AddBandHeaderInSpecifiedRect"

    ''' <summary>
    ''' Headers whose rectangle misses this element's own rectangle are skipped, so nothing is
    ''' created or reused for headers scrolled out of view. Otherwise an old HeaderUIElement is
    ''' reused when one exists, bound to the header, sized, and appended to the new child
    ''' collection.
    ''' </summary>
    Private Sub AddBandHeaderInSpecifiedRect(ByVal elements As UIElementsCollection, _
        ByVal elementType As Type, _
        ByVal ultraRect As Rectangle, _
        ByVal headerToPass As HeaderBase, _
        ByVal avoidUnscrollablePad As Boolean)

        If Not ultraRect.IntersectsWith(Me.rectValue) Then Return

        ' look for existing element to use
        '
        Dim element As HeaderUIElement = DirectCast(UIElement.ExtractExistingElement(elements, GetType(HeaderUIElement), True), HeaderUIElement)

        ' if we dont find one then create one
        '
        If element Is Nothing Then
            element = New HeaderUIElement(Me)
        End If

        ' initialize
        '
        element.InitializeHeader(headerToPass)
        DirectCast(element, UIElement).Rect = ultraRect

        If (element IsNot Nothing) Then MyBase.ChildElements.Add(element)

    End Sub

#End Region ' AddBandHeaderInSpecifiedRect

#Region "Overrides"

#Region "Draw"

#Region "DrawBackColor"

    Protected Overrides Sub DrawBackColor(ByRef drawParams As Infragistics.Win.UIElementDrawParams)
        ' Do not draw any background color here because the parent LayoutUIElements draw
        ' the background of the entire RowScrollRegion
    End Sub

#End Region ' DrawBackColor

#Region "DrawImageBackground"

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Do not draw Image background here because the parent LayoutUIElements draw
        ' the background of the entire RowScrollRegion
    End Sub

#End Region ' DrawImageBackground

#End Region ' Draw

    ''' <summary>
    ''' No border of its own; the child header elements draw theirs, and a BorderSides value of
    ''' zero has no side flags set.
    ''' </summary>
    Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
        Get
            Return UIElementBorderStyle.None
        End Get
    End Property

    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            Return CType(0, System.Windows.Forms.Border3DSide)
        End Get
    End Property

#End Region ' Overrides

End Class 'BandHeadersUIElement 
