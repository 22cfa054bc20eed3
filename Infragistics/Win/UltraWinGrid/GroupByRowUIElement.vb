Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win
Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization

''' <summary>
''' A UIElement-derived class that represents a group-by row.
''' </summary>
Public Class GroupByRowUIElement

	Inherits UIElement

	''' <summary>
	''' Horizontal gap in pixels, used twice in PositionChildElements: between the row's left
	''' edge and the expansion indicator, and between the indicator and the description.
	''' </summary>
	Friend Const ConnectorOffset As Integer = 2
	''' <summary>
	''' Target height for the expansion indicator when the row is taller than this. It is also
	''' the width at or above which flat mode shrinks the indicator by one pixel on each side.
	''' </summary>
	Friend Const IndicatorSize As Integer = 11
	Friend Const IndicatorMaxSize As Integer = 15

	''' <summary>
	''' The parent's size at the moment this element is bound to a row, exposed through
	''' OrigParentSize.
	''' </summary>
	Private originalParentSize As Size

	''' <summary>
	''' OnDoubleClick toggles the row only while this holds MouseButtons.Left.
	''' </summary>
	Private mouseDownButton As MouseButtons = MouseButtons.None
	Private mouseDownPoint As Point = Point.Empty

	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub
	''' <summary>
	''' Storing the row as PrimaryContext is what the GroupByRow property reads, and child
	''' elements find the row through GetContext on this element. The parent's size is captured
	''' here, so call this after the element has a parent with a rect.
	''' </summary>
	Friend Sub BindGroupByRow(ByVal row As UltraGridGroupByRow)
		Me.PrimaryContext = row
		Me.originalParentSize = MyBase.Parent.Rect.Size
	End Sub

#Region "Private/Internal Properties"
	Friend ReadOnly Property OrigParentSize() As Size
		Get
			Return Me.originalParentSize
		End Get
	End Property
#End Region 'Private/Internal Properties

#Region "Overrides of ColorScheme/default appearance/etc"

	''' <summary>
	''' Appearance comes entirely from the row, including its selected appearance, so this
	''' element follows the row's selection state.
	''' </summary>
	Protected Overrides Sub InitAppearance(ByRef appData As AppearanceData, _
		ByRef flags As AppearancePropFlags)

		Me.GroupByRow.ResolveAppearance(appData, flags)

	End Sub

#End Region 'Overrides of ColorScheme/default appearance/etc

#Region "Properties"

	''' <summary>
	''' Nothing until BindGroupByRow has run.
	''' </summary>
	Public ReadOnly Property GroupByRow() As UltraGridGroupByRow
		Get
			Return CType(Me.PrimaryContext, UltraGridGroupByRow)
		End Get
	End Property

#End Region 'Properties

#Region "Methods"

#Region "Overrides"

	''' <summary>
	''' Lays out two children left to right: a square expansion indicator, then the description
	''' area filling the rest of the row. Existing child elements of each type are reused rather
	''' than recreated.
	''' </summary>
	Protected Overrides Sub PositionChildElements()

		Dim row As UltraGridGroupByRow = Me.GroupByRow

		Dim space As Rectangle
		Dim indicatorRect As Rectangle

		' The old collection is set aside so the indicator and description elements can be
		' pulled out of it and reused. Whatever remains in it is cleared at the end.
		Dim prevChildElemCollection As UIElementsCollection = Me.ChildElements
		Me.childElementsCollection = Nothing

		Dim indicatorElem As GroupByRowExpansionIndicatorUIElement = _
               CType(UIElement.ExtractExistingElement(prevChildElemCollection, _
               GetType(GroupByRowExpansionIndicatorUIElement), True),  _
               GroupByRowExpansionIndicatorUIElement) 

		If Nothing Is indicatorElem Then
			indicatorElem = New GroupByRowExpansionIndicatorUIElement(Me)
		End If

		' The indicator is centred vertically and made square. For a row 21 high, 21-11=10 and
		' 10\2=5, so it shrinks by 5 top and bottom to 11. For 20 high, 9\2=4 leaves 12,
		' because integer division rounds down. Rows 11 or less keep their full height.
		indicatorRect = Me.Rect
		indicatorRect.X += ConnectorOffset

		If indicatorRect.Height > IndicatorSize Then
			indicatorRect.Inflate(0, -((indicatorRect.Height - _
				IndicatorSize) \ 2))

		End If
		indicatorRect.Width = indicatorRect.Height

		' In flat mode an indicator of 11 or more loses a pixel on each side, so 11x11 becomes
		' 9x9.
		If indicatorRect.Width >= IndicatorSize AndAlso _
			row.Layout.Grid.FlatMode Then

			indicatorRect.Inflate(-1, -1)

		End If

		indicatorElem.Rect = indicatorRect
		Me.ChildElements.Add(indicatorElem)


		' The final indicator rect is kept in space so the description can start after it, and
		' indicatorRect is reused as the description rect starting again from the full row.
		space = indicatorRect
		indicatorRect = Me.Rect

		' Only the top border is skipped here, matching BorderSides, which always includes
		' Top.
		Dim topBorderThickness As Integer = row.Layout.GetBorderThickness(Me.BorderStyle)

		indicatorRect.Y += topBorderThickness
		indicatorRect.Height -= topBorderThickness

		' X is set absolutely while Width shrinks by the same amount. For a row at X=0 and 200
		' wide with the indicator at X=2, width 11 (Right 13), the description gets X=15 and
		' width 200-13=187.
		indicatorRect.X = ConnectorOffset + space.Right
		indicatorRect.Width -= ConnectorOffset + space.Width


		' The band's group-by padding insets all four sides; with padding 2, the example above
		' becomes X=17, width 183.
		indicatorRect.Inflate(-1 * row.Band.GroupByRowPaddingResolved, _
			-1 * row.Band.GroupByRowPaddingResolved)


		Dim descElem As GroupByRowDescriptionUIElement = _
			CType(UIElement.ExtractExistingElement(prevChildElemCollection, _
			GetType(GroupByRowDescriptionUIElement), True), _
			GroupByRowDescriptionUIElement)

		If Nothing Is descElem Then
			descElem = New GroupByRowDescriptionUIElement(Me)
		End If

		descElem.Rect = indicatorRect
		Me.ChildElements.Add(descElem)

		' Discards any old children that were not reused.
		prevChildElemCollection.Clear()


	End Sub '  PositionChildElements

	''' <summary>
	''' The active cell is taken out of edit mode before the row is expanded or collapsed.
	''' Toggling is based on ShowAsExpanded, the displayed state, rather than Expanded.
	''' </summary>
	Protected Overrides Sub OnDoubleClick(ByVal adjustableArea As Boolean)

		If Me.mouseDownButton = MouseButtons.Left Then

			Dim row As UltraGridGroupByRow = Me.GroupByRow

			If Not Nothing Is row.Layout.ActiveCell Then
				row.Layout.ActiveCell.ExitEditMode()
			End If

			row.Expanded = Not (row.ShowAsExpanded)
		End If

		MyBase.OnDoubleClick(adjustableArea)

	End Sub


	''' <summary>
	''' Always the row's resolved style, which UltraGridGroupByRow fixes at Raised.
	''' </summary>
	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			Return Me.GroupByRow.BorderStyleResolved
		End Get
	End Property

	''' <summary>
	''' A top-level group-by row draws only its top border; a nested one also draws its left
	''' edge.
	''' </summary>
	Public Overrides ReadOnly Property BorderSides() As Border3DSide
		Get
			If Nothing Is Me.GroupByRow.ParentRow Then
				Return Border3DSide.Top
			Else
				Return Border3DSide.Left Or Border3DSide.Top
			End If
		End Get
	End Property

#End Region ' Overrides

#End Region ' Methods

End Class ' GroupByRowUIElement

''' <summary>
''' A UIElement-derived class that represents the connector area of a group-by row.
''' </summary>
Public Class GroupByRowConnectorUIElement

	Inherits UIElement

	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub

	''' <summary>
	''' Must be called before GroupByRow, InitAppearance or BorderStyle are used, since they all
	''' read the row from PrimaryContext.
	''' </summary>
	Friend Sub SetGroupByRow(ByVal row As UltraGridGroupByRow)
		Me.PrimaryContext = row
	End Sub

	Friend ReadOnly Property GroupByRow() As UltraGridGroupByRow
		Get
			Return CType(Me.PrimaryContext, UltraGridGroupByRow)
		End Get
	End Property

	''' <summary>
	''' Uses the base appearance, which skips the selected-row appearance, so the connector does
	''' not change colour when the row is selected.
	''' </summary>
	Protected Overrides Sub InitAppearance(ByRef appData As AppearanceData, _
		ByRef flags As AppearancePropFlags)

		Me.GroupByRow.ResolveBaseAppearance(appData, flags)

	End Sub

	Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
		' Don't draw anything
	End Sub

	''' <summary>
	''' A top-level row has no connector border. A nested row uses the row's raised style, drawn
	''' on the left side only.
	''' </summary>
	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			If Nothing Is Me.GroupByRow.ParentRow Then
				Return UIElementBorderStyle.None
			End If

			Return Me.GroupByRow.BorderStyleResolved
		End Get
	End Property

	Public Overrides ReadOnly Property BorderSides() As Border3DSide
		Get
			Return Border3DSide.Left
		End Get
	End Property

End Class ' GroupByRowConnectorUIElement

''' <summary>
''' The expansion indicator of a group-by row.
''' </summary>
Public Class GroupByRowExpansionIndicatorUIElement

	Inherits Infragistics.Win.ExpansionIndicatorUIElement

	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub

	''' <summary>
	''' The indicator always uses the system control colours, regardless of the row's
	''' appearance.
	''' </summary>
	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, _
		ByRef requestedProps As AppearancePropFlags)

		appearance.BackColor = SystemColors.Control
		appearance.ForeColor = SystemColors.ControlText

	End Sub

	''' <summary>
	''' The row is found through the parent element's context chain, not through this element's
	''' own PrimaryContext.
	''' </summary>
	Public ReadOnly Property GroupByRow() As UltraGridGroupByRow
		Get
			Return CType(MyBase.Parent.GetContext(GetType(UltraGridGroupByRow), True), UltraGridGroupByRow)
		End Get
	End Property

	''' <summary>
	''' Open state mirrors the row's displayed expansion state, so the glyph matches what is
	''' drawn.
	''' </summary>
	Public Overrides ReadOnly Property IsOpen() As Boolean
		Get
			Return Me.GroupByRow.ShowAsExpanded
		End Get
	End Property

	''' <summary>
	''' Same steps as a double-click on the row: leave cell edit mode, then flip the displayed
	''' expansion state.
	''' </summary>
	Protected Overrides Sub Toggle()

		Dim row As UltraGridGroupByRow = Me.GroupByRow

		If Not Nothing Is row.Layout.ActiveCell Then
			row.Layout.ActiveCell.ExitEditMode()
		End If

		row.Expanded = Not (row.ShowAsExpanded)

	End Sub

	Protected Overrides ReadOnly Property CanExpand() As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			Return UIElementBorderStyle.RaisedSoft
		End Get
	End Property

End Class ' GroupByRowExpansionIndicatorUIElement

''' <summary>
''' Supplies the description text on demand. The text is fetched from the row each time it is
''' requested, so a change in the mask, row count or summaries shows up without rebuilding the
''' element.
''' </summary>
Friend Class GroupByRowDescriptionTextProvider
	Inherits TextProviderBase

	Friend Sub New(ByVal element As UIElement)
		MyBase.New(element)

	End Sub
	Public Overrides Function GetText(ByVal textElement As DependentTextUIElement) As String
		' The row is found by walking up from the text element's context.
		Dim row As UltraGridGroupByRow = CType(textElement.GetContext(GetType(UltraGridGroupByRow), True), UltraGridGroupByRow)
		Return row.DescriptionWithSummaries
	End Function

End Class

''' <summary>
''' A UIElement-derived class that represents the description area of a group-by row.
''' </summary>
   Public Class GroupByRowDescriptionUIElement

       Inherits UIElement

       Friend Sub New(ByVal parent As UIElement)
           MyBase.New(parent)
       End Sub

#Region "Properties"

       Public ReadOnly Property GroupByRow() As UltraGridGroupByRow
           Get
               ' Like the indicator, this finds the row through its parent's context.
               Return CType(MyBase.Parent.GetContext(GetType(UltraGridGroupByRow), True), UltraGridGroupByRow)
           End Get
       End Property

       Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
           Get
               Return UIElementBorderStyle.None
           End Get
       End Property

#End Region 'Properties

#Region "Methods"

#Region "Overrides of ColorScheme/default appearance/etc"

       Protected Overrides Sub InitAppearance(ByRef appData As AppearanceData, ByRef flags As AppearancePropFlags)
           ' The row's appearance is used, with text always centred vertically whatever the
           ' appearance says.
           Me.GroupByRow.ResolveAppearance(appData, flags)

           appData.TextVAlign = VAlign.Middle
       End Sub

#End Region 'Overrides of ColorScheme/default appearance/etc

#Region "Overrides"


       ''' <summary>
       ''' Places an optional image from the row's appearance at one side, then gives the text
       ''' element whatever width is left.
       ''' </summary>
       Protected Overrides Sub PositionChildElements()

           Dim row As UltraGridGroupByRow = Me.GroupByRow
           Dim allocRect As Rectangle = Me.RectInsideBorders
           Dim prevChildElemCollection As UIElementsCollection = Me.ChildElements
           Me.childElementsCollection = Nothing


           ' Position an image element.
           '
           Dim imageElem As ImageUIElement = _
               CType(UIElement.ExtractExistingElement(prevChildElemCollection, _
               GetType(ImageUIElement), True), ImageUIElement)
           Dim appearance As New AppearanceData
           ' The row's appearance is resolved here so the image and its horizontal and vertical
           ' alignment can be read.
           Me.InitAppearance(appearance, CType(448L, AppearancePropFlags))

           ' Get the image for the image UIElement.
           If appearance.HasPropertyBeenSet(CType(256L, AppearancePropFlags)) Then

               ' Get the image.
               '
               Dim img As Image = appearance.GetImage(row.Layout.Grid.ImageList)

               ' When the row scroll region shows a scrollbar, the available width shrinks by the
               ' system vertical scrollbar width, so an image aligned right is not placed under
               ' the scrollbar.
               Dim rsr As RowScrollRegion = CType(Me.GetContext(GetType(RowScrollRegion), True), RowScrollRegion)
               If Not rsr Is Nothing Then
                   If Not rsr.ScrollbarRect.IsEmpty Then

                       allocRect.Width -= SystemInformation.VerticalScrollBarWidth
                   End If
               End If

               ' Then if we have a valid image then setup the portion of the rect
               ' for the image.
               '
               Dim toAllocateForImage As Size
               If Not img Is Nothing Then
                   toAllocateForImage = img.Size
                   If toAllocateForImage.Width > 0 AndAlso toAllocateForImage.Height > 0 Then
                       Dim imageRect As New Rectangle(allocRect.Location, toAllocateForImage)
                       ' Images taller than the area are scaled down with their aspect ratio
                       ' kept. A 32x32 image in a 16-high area gives ratio 0.5 and becomes 16x16.
                       ' Shorter images keep their own size.
                       If imageRect.Height > allocRect.Height Then
                           Dim ratio As Double = CDbl(allocRect.Height) / CDbl(imageRect.Height)
                           imageRect.Height = allocRect.Height
                           imageRect.Width = CInt(Fix(imageRect.Width * ratio))
                       End If

                       Select Case appearance.ImageHAlign
                           ' With left or default alignment, the text starts 2 pixels after the
                           ' image's right edge.
                           Case HAlign.Default, HAlign.Left

                               allocRect.Width -= imageRect.Right + 2 - allocRect.X
                               allocRect.X = imageRect.Right + 2
                                                             
                           ' With right alignment, the image sits at the right edge and the text
                           ' width ends at the image's left edge.
                           Case HAlign.Right
                               imageRect.X = allocRect.Right - imageRect.Width
                               allocRect.Width = imageRect.Left - allocRect.Left
                           ' Centred images are moved to the middle, but the text rect keeps its
                           ' full width and is not reduced.
                           Case Else
                               imageRect.X += (allocRect.Width - imageRect.Width) \ 2
                       End Select
                       Select Case appearance.ImageVAlign
                           Case VAlign.Bottom
                               imageRect.Y = allocRect.Bottom - imageRect.Height
                           Case VAlign.Top
                               ' No need for setting rect.Y as it's already top aligned
                           Case Else
                               ' Default vertical alignment centres the image within the
                               ' available height.
                               imageRect.Y += (allocRect.Height - imageRect.Height) \ 2
                       End Select

                       ' Create a new UI element to be positioned and sized.
                       '
                       If imageElem Is Nothing Then
                           imageElem = New ImageUIElement(Me, img)
                       Else
                           imageElem.Image = img
                       End If

                       imageElem.Rect = imageRect
                       imageElem.Scaled = True

                       ' Add this element to this element's child element collection.
                       ' 
                       Me.ChildElements.Add(imageElem)
                   End If
               End If
           End If

           ' The text element and its provider are created only once and then reused on later
           ' layouts.
           Dim textElem As DependentTextUIElement = CType(UIElement.ExtractExistingElement(prevChildElemCollection, GetType(DependentTextUIElement), True), DependentTextUIElement)
           If textElem Is Nothing Then
               textElem = New DependentTextUIElement(Me, New GroupByRowDescriptionTextProvider(Me))

           End If

           Me.ChildElements.Add(textElem)


           ' The text fills whatever allocRect is left after the scrollbar and image adjustments.
           Dim textRect As Rectangle = allocRect


           textElem.Rect = textRect

           prevChildElemCollection.Clear()

       End Sub

#Region "Hide Background Elements"

       ''' <summary>
       ''' Back colour and background image are not drawn, so the parent group-by row element's
       ''' background shows through behind the image and text.
       ''' </summary>
       Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
           ' Don't draw anything
       End Sub

       Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
           ' Don't draw anything
       End Sub

#End Region ' Hide Background Elements

#End Region ' Overrides

#End Region ' Methods

   End Class ' GroupByRowDescriptionUIElement
