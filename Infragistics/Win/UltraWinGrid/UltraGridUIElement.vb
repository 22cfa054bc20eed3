Imports Infragistics.Shared
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security.Permissions

   ''' <summary>
   ''' A <see cref="UIElement"/> which acts as a container for the 
   ''' <see cref="UltraGridLayout"/> object.
   ''' </summary>
   ''' <remarks>
   ''' <p class="body">A UltraGridUIElement object represents the root element
   ''' of the grid's element tree.  It acts as a container for the grid's
   ''' associated <see cref="UltraGridLayout"/> object.</p>
   ''' </remarks>
Public Class UltraGridUIElement
       Inherits ControlUIElementBase

#Region "Private Variables"

       ' the associated UltraGridLayout
       Private layoutValue As UltraGridLayout

       ' the captionAreaElement 
       Private captionAreaElement As CaptionAreaUIElement = Nothing

       ' the dataAreaElement
       Private dataAreaElement As DataAreaUIElement = Nothing

       ' the addnew box element
       Private addNewBoxElement As AddNewBoxUIElement = Nothing

       ' the group by box element
       Private groupByBoxElement As GroupByBoxUIElement = Nothing

       ' the page footer element
       '
       Private pageFooterElement As PageFooterUIElement = Nothing

       ' the page header element
       '
       Private pageHeaderElement As PageHeaderUIElement = Nothing

#End Region ' Private Variables

#Region "Constructor"

       ''' <summary>
       ''' The grid's display control and the grid cast to IUltraControl go to the base, and
       ''' DirectCast throws if the grid does not implement that interface. The layout is stored
       ''' for the Layout property and also set as this element's primary context.
       ''' </summary>
       Friend Sub New(ByVal grid As UltraGridBase, ByVal layout As UltraGridLayout, ByVal hookEvents As Boolean)
           MyBase.New(grid.ControlForGridDisplay, DirectCast(grid, IUltraControl), hookEvents)

           Me.layoutValue = layout
		Me.PrimaryContext = layout
	End Sub

#End Region ' Constructor

#Region "Properties"

       Public ReadOnly Property Layout() As UltraGridLayout
           Get
               Return Me.layoutValue
           End Get
       End Property


       ''' <summary>
       ''' Print mode is decided by the layout, so an element built over a print layout reports
       ''' itself as a print element.
       ''' </summary>
       Public Overrides ReadOnly Property IsPrint() As Boolean
           Get
               Return Me.Layout.IsPrintLayout
           End Get
       End Property


       ''' <summary>
       ''' The layout fills in the appearance first through the request; the base then resolves
       ''' only the props still listed in request.RequestedProps.
       ''' </summary>
       Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
           Dim request As AppearanceRequest = New AppearanceRequest(GetType(UltraGridLayout), requestedProps)
           Me.Layout.InitAppearanceHolder(appearance, request)

           MyBase.InitAppearance(appearance, request.RequestedProps)
       End Sub

       ''' <summary>
       ''' Border style comes from the layout's resolved setting. It is paired with BorderSides,
       ''' which returns every side, so the whole outline is drawn.
       ''' </summary>
       Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
           Get
               Return Me.Layout.BorderStyleResolved
           End Get
       End Property
#End Region ' Properties

#Region "Overriden Methods"

       ' Return all the border sides so that the grid's border style gets drawn.
       ' 
       Public Overrides ReadOnly Property BorderSides() As Border3DSide
           Get
               Return Border3DSide.All
           End Get
       End Property

       ' Overrode Rect property to call VerifyChildElements every time the rect changes.
       ' 
       Public Overrides Property Rect() As Rectangle
           Get
               ' The getter reads the stored field directly; only the setter adds behaviour.
               Return Me.rectValue
           End Get
           Set(ByVal Value As Rectangle)
               ' After the base stores the new rect, the children are verified again, so their
               ' positions follow every resize. The False is passed to VerifyChildElements as
               ' given.
               MyBase.Rect = Value

               Me.VerifyChildElements(MyBase.ControlElement, False)
           End Set
       End Property


       ''' <summary>
       ''' Rebuilds the child list from scratch on each call. Cached child elements are reused and
       ''' recreated only when missing or disposed. In print mode only the page header, page footer
       ''' and data area are laid out. For an on-screen UltraGrid the caption and group-by box take
       ''' space from the top and the add-new box from the bottom. In both cases the data area is
       ''' added last with whatever space remains. For a grid that is not an UltraGrid the data
       ''' area fills the whole interior.
       ''' </summary>
       Protected Overrides Sub PositionChildElements()
           Me.ChildElements.Clear()

           ' create dataAreaElement if necessary
           '
           If (Me.dataAreaElement Is Nothing) OrElse (Me.dataAreaElement.Disposed) Then
               ' The data area is the one child present in every layout path, so it is created
               ' whenever it is absent.
               Me.dataAreaElement = New DataAreaUIElement(Me)
           End If

           Dim dataAreaRect As Rectangle

           ' get the entire rect of the UltraGridUIElement
           '
           dataAreaRect = Me.RectInsideBorders

           Dim gridControl As UltraGrid = TryCast(Me.Grid, UltraGrid)
           ' Print path: header and footer heights come from the calculated header/footer data
           ' for the page currently being printed.
           If Not gridControl Is Nothing AndAlso gridControl.IsPrinting Then
               Dim pageHeaderData As CalculatedPageHeaderFooters = _
                   gridControl.PrintManager.GetCalculatedPageHFData(gridControl.PrintManager.CurrentPrintingPage.PageHeaderFooterDataIndex)

               ' Take into account page header and footer heights.
               ' 
               Dim pageFooterRect As Rectangle = dataAreaRect
               Dim pageHeaderRect As Rectangle = dataAreaRect
               ' Each band's height is its content height plus twice the margin for its border
               ' style. For example, a 20-pixel header whose border style gives a margin of 1
               ' ends up 22 pixels high.
               If Not pageHeaderData Is Nothing Then
                   pageFooterRect.Height = pageHeaderData.LogicalPageLayoutInfo.PageFooterHeight
                   pageHeaderRect.Height = pageHeaderData.LogicalPageLayoutInfo.PageHeaderHeight

                   pageHeaderRect.Height += 2 * gridControl.PrintLayout.CalculateMarginsForBorderStyle(pageHeaderData.LogicalPageLayoutInfo.PageHeaderBorderStyle)
                   pageFooterRect.Height += 2 * gridControl.PrintLayout.CalculateMarginsForBorderStyle(pageHeaderData.LogicalPageLayoutInfo.PageFooterBorderStyle)
               Else
                   ' With no header/footer data the content height is zero, but the margin for
                   ' the grid's own border style is still added. A border style with a nonzero
                   ' margin therefore still yields thin header and footer bands.
                   pageFooterRect.Height = 0
                   pageHeaderRect.Height = 0

                   pageHeaderRect.Height += 2 * gridControl.PrintLayout.CalculateMarginsForBorderStyle(Me.BorderStyle)
                   pageFooterRect.Height += 2 * gridControl.PrintLayout.CalculateMarginsForBorderStyle(Me.BorderStyle)
               End If

               ' A height of exactly -1 is turned into zero. Any height that is not positive
               ' fails the checks below, and no band is added for it.
               If -1 = pageFooterRect.Height Then
                   pageFooterRect.Height = 0
               End If
               If -1 = pageHeaderRect.Height Then
                   pageHeaderRect.Height = 0
               End If

               ' If page header height is not 0 then instantiate a PageHeaderUIElement and put
               ' it above the data area.
               '
               If pageHeaderRect.Height > 0 Then
                   If Me.pageHeaderElement Is Nothing OrElse Me.pageHeaderElement.Disposed Then
                       Me.pageHeaderElement = New PageHeaderUIElement(Me)
                   End If

                   ' The header takes space off the top. For example, an interior at Y=0 with
                   ' height 500 and a 30-pixel header leaves the data area at Y=30 with height
                   ' 470.
                   dataAreaRect.Height -= pageHeaderRect.Height
                   dataAreaRect.Offset(0, pageHeaderRect.Height)

                   Me.ChildElements.Add(Me.pageHeaderElement)

                   ' set the pageHeaderUIElement's rect
                   '
                   Me.pageHeaderElement.Rect = pageHeaderRect
               End If

               ' add if the page footer is visible
               '
               If pageFooterRect.Height > 0 Then
                   If Me.pageFooterElement Is Nothing OrElse Me.pageFooterElement.Disposed Then
                       Me.pageFooterElement = New PageFooterUIElement(Me)
                   End If

                   dataAreaRect.Height -= pageFooterRect.Height
                   ' The footer rect still starts at the interior top, so it is shifted by the
                   ' header height plus the already reduced data height. For example, height 500
                   ' with a 30 header and a 20 footer gives data height 450 and the footer at
                   ' Y=480.
                   pageFooterRect.Offset(0, pageHeaderRect.Height + dataAreaRect.Height)

                   Me.ChildElements.Add(Me.pageFooterElement)

                   ' set the pageFooterUIElement's rect
                   '
                   Me.pageFooterElement.Rect = pageFooterRect
               End If
           ElseIf gridControl IsNot Nothing Then
               ' Screen path for an UltraGrid. The order is caption, then group-by box, then data
               ' area, with the add-new box at the bottom of what is left.
               Dim captionAreaRect As Rectangle = dataAreaRect
               ' the addnew box rect is below the dataAreaRect
               Dim addNewBoxRect As Rectangle = dataAreaRect

               ' The caption takes the layout's cached caption height and the untrimmed top of
               ' the interior.
               captionAreaRect.Height = Me.layoutValue.CachedCaptionHeight

               ' create the captionAreaElement if necessary
               '
               If (Me.captionAreaElement Is Nothing) OrElse (Me.captionAreaElement.Disposed) Then
                   Me.captionAreaElement = New CaptionAreaUIElement(Me)
               End If

               ' instantiate the addNewBoxElement if it is visible
               ' 
               If (Me.addNewBoxElement Is Nothing) OrElse (Me.addNewBoxElement.Disposed) Then
                   ' The add-new box element is created, and given its AddNewBox, only while the
                   ' box is visible. A cached element is kept even if the box is later hidden,
                   ' and the Hidden checks further down decide whether it is added.
                   If Not Me.Layout.AddNewBox.Hidden Then
                       Me.addNewBoxElement = New AddNewBoxUIElement(Me)

                       Me.addNewBoxElement.SetAddNewBox(Me.Layout.AddNewBox)
                   End If
               End If

               ' instantiate the groupByBoxElement if necessary
               '
               If (Me.groupByBoxElement Is Nothing) OrElse (Me.groupByBoxElement.Disposed) Then
                   ' The group-by element is created only when its resolved hidden state is
                   ' false, and resizability is set only at creation. A reused element keeps its
                   ' earlier setting.
                   If Not Me.Layout.GroupByBox.HiddenResolved Then
                       Me.groupByBoxElement = New GroupByBoxUIElement(Me)

                       ' Set the resizability for the group by box.
                       ' 
                       Me.groupByBoxElement.SetResizability(Me.Layout.GroupByBox)
                   End If
               End If

               ' if the grid has a caption...
               '
               If gridControl.HasCaption Then
                   ' adjust the layout of the captionAreaRect and dataAreaRect
                   dataAreaRect.Height -= captionAreaRect.Height
                   ' Caption space is removed from the top of the data area. Without a caption,
                   ' the caption rect and element exist but are never added.
                   dataAreaRect.Offset(0, captionAreaRect.Height)
               End If

               ' The box's height is half the remaining height or its ideal height, whichever is
               ' smaller, using integer division. For example, 400 remaining with ideal 60 gives
               ' 60, while 101 remaining gives 50.
               If Not Me.Layout.GroupByBox.HiddenResolved Then
                   ' the groupbox will be a maximum of half the height of the
                   ' remaining data area, but no more than its ideal height.
                   '
                   Dim groupByBoxRect As Rectangle = dataAreaRect
                   groupByBoxRect.Height = System.Math.Min(dataAreaRect.Height \ 2, Me.Layout.GroupByBox.IdealHeight)

                   ' This uses the element created or reused above under the same HiddenResolved
                   ' condition.
                   Me.groupByBoxElement.Rect = groupByBoxRect

                   dataAreaRect.Y = dataAreaRect.Y + groupByBoxRect.Height
                   dataAreaRect.Height = dataAreaRect.Height - groupByBoxRect.Height

                   Me.ChildElements.Add(Me.groupByBoxElement)
               End If

               ' the addNewBoxElement's height is the layout's maximum add new box height
               '
               If Not Me.Layout.AddNewBox.Hidden Then
                   addNewBoxRect = dataAreaRect
                   ' The add-new box takes its maximum height from the bottom of the remaining
                   ' space. For example, remaining Y=60 and height 440 with a maximum of 40 gives
                   ' data height 400 and the box at Y=460.
                   addNewBoxRect.Height = Me.layoutValue.AddNewBoxMaxHeight
                   dataAreaRect.Height -= addNewBoxRect.Height
                   addNewBoxRect.Offset(0, dataAreaRect.Height)
               End If


               ' if the grid has a caption...
               '
               If gridControl.HasCaption Then
                   ' For example, a caption at X=2, Y=2, W=200, H=20 becomes X=1, Y=1, W=202,
                   ' H=21, growing one pixel on the left, right and top edges.
                   If Me.Layout.BorderStyleHeaderResolved(Me.Grid.DisplayLayout.BorderStyleHeaderDefault) Then
                       If Not Me.Layout.Grid.SupportThemes OrElse Me.Layout.IsPrintLayout Then
                           ' Adjust the caption area rects location and size so that it covers the
                           ' 1 pixel wide empty area along the edges,
                           captionAreaRect.Y -= 1
                           captionAreaRect.Height += 1
                           captionAreaRect.X -= 1
                           captionAreaRect.Width += 2
                       End If
                   End If

                   ' Children are added in this order: caption, add-new box, then data area.
                   Me.ChildElements.Add(Me.captionAreaElement)

                   ' set the captionAreaElement's rect
                   '
                   Me.captionAreaElement.Rect = captionAreaRect
               End If

               ' The element used here was created or reused above when the box was visible.
               If Not Me.Layout.AddNewBox.Hidden Then
                   Me.ChildElements.Add(Me.addNewBoxElement)

                   ' set the addNewBoxUIElement's rect
                   '
                   Me.addNewBoxElement.Rect = addNewBoxRect
               End If
           End If

           ' The data area is added last on every path, including grids that are not an
           ' UltraGrid, where it covers the full interior.
           Me.ChildElements.Add(Me.dataAreaElement)

           ' set the dataAreaUIElement's rect
           '
           Me.dataAreaElement.Rect = dataAreaRect
	End Sub


	''' <summary>
	''' The grid is read through the layout each time rather than stored on this element.
	''' </summary>
	Public ReadOnly Property Grid() As UltraGridBase
	    Get
	        Return Me.Layout.Grid
	    End Get
	End Property

       ' Overriding this method so the right click sets the proper
       ' active row scroll region and active col scroll region.
       '
       Protected Overrides Function OnPreMouseDown(ByRef msgInfo As MouseMessageInfo) As Boolean

           ' Only an UltraGrid gets scroll-region activation and focus handling here. Returning
           ' False leaves the mouse down to proceed.
           If Not TypeOf Me.Grid Is UltraGrid Then
               Return False
           End If

           ' Get the clicked on element.
           Dim elem As UIElement = MyBase.ElementFromPoint(New Point(msgInfo.X, msgInfo.Y))

           If Not elem Is Nothing Then
               ' A click on, or inside, a row/column region intersection makes its row and column
               ' scroll regions active, for any button and before focus is considered.
               If TypeOf elem Is RowColRegionIntersectionUIElement OrElse _
                   Not elem.GetAncestor(GetType(RowColRegionIntersectionUIElement)) Is Nothing Then
                   Dim rowScrollReg As RowScrollRegion
                   Dim colScrollReg As ColScrollRegion

                   ' Each region is found through the element's context. If either is missing,
                   ' the currently active region of that kind is left unchanged.
                   rowScrollReg = CType(elem.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
                   colScrollReg = CType(elem.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

                   If Not rowScrollReg Is Nothing Then
                       Me.Grid.ActiveRowScrollRegion = rowScrollReg
                   End If
                   If Not colScrollReg Is Nothing Then
                       Me.Grid.ActiveColScrollRegion = colScrollReg
                   End If
               End If

               ' If the control is disabled then don't give it focus. Don't set the
               ' focus either when the right mouse button is pressed.
               '
               If msgInfo.Buttons <> MouseButtons.Right AndAlso Me.Grid.Enabled AndAlso Not Me.Grid.ContainsFocus Then
                   ' The grid is not given focus at design time.
                   If Not Me.Grid.DesignMode Then
                       Try
                           ' A UIPermission for all windows is asserted only when
                           ' HasSamePublicKey is True for the grid's type. Any exception from the
                           ' assert or from Focus is swallowed, and the focus check below decides
                           ' the outcome.
                           If Infragistics.Shared.DisposableObject.HasSamePublicKey(Me.Grid.GetType()) Then
                               Dim perm As UIPermission = New UIPermission(UIPermissionWindow.AllWindows)
                               perm.Assert()
                           End If

                           Me.Grid.Focus()
                       Catch
                       End Try
                   End If

                   ' Cancel the mouse down if the grid did not get focus in the
                   ' above call.
                   '
                   If Not Me.Grid.ContainsFocus AndAlso Not Me.Grid.DesignMode Then
                       ' This covers focus that was refused or lost to a swallowed exception.
                       ' Right clicks, disabled grids and grids that already held focus never
                       ' reach this point.
                       Return True
                   End If
               End If
           End If

           Return False
       End Function


       Public Overloads Overrides Sub Draw(ByVal graphics As Graphics, _
           ByVal invalidRectangle As System.Drawing.Rectangle, ByVal doubleBuffer As Boolean, _
           ByVal isAlphaBlendingSupported As Boolean)

           ' Column scroll regions and then row scroll regions are regenerated before every draw,
           ' so painting reflects their current state.
           Me.Layout.ColScrollRegions.RegenerateRegion()
           Me.Layout.RowScrollRegions.RegenerateRegion()

           MyBase.Draw(graphics, invalidRectangle, doubleBuffer, isAlphaBlendingSupported)
       End Sub

#Region "KeyAction Handlers"

       ''' <summary>
       ''' All three key-action members forward to the grid, so the grid's mappings, state and
       ''' action handling govern keyboard input for this element.
       ''' </summary>
       Protected Overrides ReadOnly Property KeyActionMappings() As KeyActionMappingsBase
           Get
               Return Me.Grid.GetKeyActionMappings()
           End Get
       End Property

       Protected Overrides ReadOnly Property CurrentState() As Long
           Get
               Return Me.Grid.GetCurrentState()
           End Get
       End Property

       Protected Overrides Function PerformKeyAction(ByVal actionCode As [Enum], ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
           Return Me.Grid.PerformKeyAction(actionCode, shiftKeyDown, ctlKeyDown)
       End Function

#End Region ' KeyAction Handlers

       ''' <summary>
       ''' Custom drawing applies only to print layouts whose image origin is Grid or
       ''' PrintLayoutDataArea; every other case goes to the base. The image is placed within, and
       ''' clipped to, the area inside the borders.
       ''' </summary>
       Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
           ' If the image is being drawn for the print layout then make sure 
           ' the image is sized to the client area.
           '
           If Me.Layout Is Nothing OrElse Not Me.Layout.IsPrintLayout Then
               MyBase.DrawImageBackground(drawParams)
               Return
           End If

           ' adjust image based on origin
           '
           If ImageBackgroundOrigin.Grid <> drawParams.AppearanceData.ImageBackgroundOrigin AndAlso _
               ImageBackgroundOrigin.PrintLayoutDataArea <> drawParams.AppearanceData.ImageBackgroundOrigin Then
               MyBase.DrawImageBackground(drawParams)
               Return
           End If

           ' Without a background image there is nothing to draw.
           If drawParams.AppearanceData.ImageBackground Is Nothing Then
               Return
           End If

           ' if the image will not intersect the invalidRect, no 
           ' need to continue
           '
           Dim clientArea As Rectangle = Me.RectInsideBorders
           ' Nothing is drawn when the client area does not touch the invalid rect.
           If Not (clientArea.IntersectsWith(drawParams.InvalidRect)) Then
               Return
           End If

           ' make sure we clip the image in the ClientArea
           ' 
           Dim clipRect As Rectangle = clientArea

           ' determine the point at which to start drawing the image
           '
           Dim topLeft As Rectangle = New Rectangle(0, 0, 0, 0)
           ' Both accepted origins map to the whole client area, so topLeft is the full target
           ' rect, not only a corner.
           Select Case drawParams.AppearanceData.ImageBackgroundOrigin
               Case ImageBackgroundOrigin.Grid
                   topLeft = clientArea
               Case ImageBackgroundOrigin.PrintLayoutDataArea
                   topLeft = clientArea
           End Select

           ' set graphics clipping
           '
           Dim oldClip As System.Drawing.Region = drawParams.Graphics.Clip
           ' The previous clip was saved above. The temporary region narrows drawing to the
           ' client area and is disposed once it has been intersected.
           Dim clipRegion As Region = New Region(clipRect)

           drawParams.Graphics.IntersectClip(clipRegion)
           clipRegion.Dispose()

           ' draw the image according to the Style attribute in the AppearanceData
           '
           Select Case (drawParams.AppearanceData.ImageBackgroundStyle)
               ' Tiles are drawn at the image's own size from the client area's top-left corner.
               ' For example, a 100x50 image in a 250x120 area at the origin draws at x 0, 100,
               ' 200 and y 0, 50, 100, and the clip trims the overhang.
               Case ImageBackgroundStyle.Tiled

                   ' drawing one image at a time
                   '
                   Dim repeatArea As Rectangle = New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                   ' step through the area displaying the image 
                   ' for each row.
                   '
                   Dim y As Integer = topLeft.Top
                   While y < topLeft.Bottom
                       If y > clipRect.Bottom Then
                           Exit While
                       End If
                       ' A tile row whose bottom lies above the clip top is skipped without
                       ' drawing, and columns left of the clip are skipped the same way below.
                       If y + repeatArea.Height < clipRect.Top Then
                           y += repeatArea.Height

                           Continue While
                       End If

                       Dim x As Integer = topLeft.Left

                       While x < topLeft.Right
                           If x > clipRect.Right Then
                               Exit While
                           End If
                           If x + repeatArea.Width < clipRect.Left Then
                               x += repeatArea.Width

                               Continue While
                           End If

                           drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, x, y, repeatArea.Width, repeatArea.Height)
                           x += repeatArea.Width
                       End While

                       y += repeatArea.Height
                   End While
                   Exit Select
               Case ImageBackgroundStyle.Centered
                   Dim centeredArea As Rectangle = New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)

                   ' The image rect, at its natural size, is aligned center and middle within the
                   ' client area. It is drawn only when it meets the invalid rect.
                   DrawUtility.AdjustHAlign(HAlign.Center, centeredArea, topLeft)
                   DrawUtility.AdjustVAlign(VAlign.Middle, centeredArea, topLeft)

                   If centeredArea.IntersectsWith(drawParams.InvalidRect) Then
                       drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, centeredArea)
                   End If
                   Exit Select
               Case ImageBackgroundStyle.Stretched
                   ' Stretched and every other style draw the image scaled to fill the whole
                   ' client area, because topLeft is the full rect.
                   drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, topLeft)
                   Exit Select
               Case Else
                   ' default is to start drawing at upper left
                   drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, topLeft)
                   Exit Select
           End Select

           ' release the clipping
           '
           If Not oldClip Is Nothing Then
               ' The Graphics.Clip getter returns a new Region, so the saved copy is restored and
               ' then disposed here.
               drawParams.Graphics.Clip = oldClip
               oldClip.Dispose()
           End If

       End Sub

#End Region ' Overriden Methods

End Class
