Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win


''' <summary>
''' Lays out the current page's footer text as up to three text elements over one inside
''' rectangle, and paints a background image that can be anchored to the whole printed layout
''' rather than to the footer itself.
''' </summary>
Public Class PageFooterUIElement
	Inherits UIElement

	''' <summary>
	''' Right part, set only when the footer text has at least three tab-separated parts; it is
	''' reused across layout passes when an existing element can be extracted.
	''' </summary>
	Private topRightTextElement As TextUIElement = Nothing
	''' <summary>
	''' Center part, set whenever the footer text has two or more parts.
	''' </summary>
	Private centerTextElement As TextUIElement = Nothing
	''' <summary>
	''' Left part, set whenever a footer string exists; with a single part it holds the whole
	''' text.
	''' </summary>
	Private topLeftTextElement As TextUIElement = Nothing

	Friend Sub New(ByVal parent As Infragistics.Win.UIElement)
		MyBase.New(parent)

	End Sub

	Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
		Get
			' Read from the layout info of the logical page being printed, so each page can
			' carry its own footer border; Me.Control must be an UltraGrid or the DirectCast
			' throws.
			Return DirectCast(Me.Control, UltraGrid).PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageFooterBorderStyle
		End Get

	End Property

	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)

		' Allow the print manager to merge in any appearance properties
		'
		If Not Me.Grid Is Nothing AndAlso Not Me.Grid.PrintManager Is Nothing Then
			Me.Grid.PrintManager.InitFooterAppearance(appearance, requestedProps)
		End If

	End Sub

	Friend ReadOnly Property Grid() As UltraGrid
		Get
			' The parent must be an UltraGridUIElement or the DirectCast throws; TryCast then
			' yields Nothing when the parent's grid is not an UltraGrid, which the callers
			' here check for.
			Return TryCast(DirectCast(Me.Parent, UltraGridUIElement).Grid, UltraGrid)
		End Get
	End Property

	Protected Overrides Sub PositionChildElements()

		' The previous children are held so their text elements can be pulled out and reused
		' instead of being created anew on every layout pass.
		Dim oldChildElements As UIElementsCollection = Me.ChildElements

		' Clear out the child element array
		'
		Me.childElementsCollection.Clear()

		' Without a grid there is no print manager to read the footer from, so the element is
		' left with no children.
		If Me.Grid Is Nothing Then
			Return
		End If

		Dim footer As String = Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageFooter
		Dim pageNumberString As String = Me.Grid.PrintManager.CurrentPrintingPageNumber.ToString()
		If footer Is Nothing Then
			Return
		End If
		' Every <#> becomes the page number; for example "Page <#>" TAB "" TAB "Report" on
		' page 3 splits into "Page 3", "" and "Report", leaving the center blank.
		footer = footer.Replace("<#>", pageNumberString)
		Dim footerSplit() As String = footer.Split(ControlChars.Tab)
		Dim partsCount As Integer = footerSplit.Length
		Dim strLeft As String
		Dim strCenter As String
		Dim strRight As String
		If footerSplit Is Nothing Then
			Return
		End If
		strLeft = footerSplit(0)
		Dim footerAppearance As New AppearanceData()
		Dim footerRequestedProps As AppearancePropFlags = CType(48L, AppearancePropFlags)

		' Each text element is first extracted from the old children by type, and a new one is
		' made only if none is found; the center and right parts repeat this step.
		Me.topLeftTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

		If Me.topLeftTextElement Is Nothing Then
			Me.topLeftTextElement = New TextUIElement(Me, strLeft)
		Else
			Me.topLeftTextElement.Text = strLeft
		End If

		' All parts share the full inside rectangle, and only their horizontal alignment keeps
		' them apart on the page.
		Me.topLeftTextElement.Rect = Me.RectInsideBorders
		Me.InitAppearance(footerAppearance, footerRequestedProps)
		' A single part leaves the left element at its default alignment; two parts add a
		' center element and three or more add a right one, and parts after the third are
		' ignored.
		If partsCount <> 1 Then
			Me.topLeftTextElement.TextHAlign = HAlign.Left

			strCenter = footerSplit(1)

			Me.centerTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

			If Me.centerTextElement Is Nothing Then
				Me.centerTextElement = New TextUIElement(Me, strCenter)
			Else
				Me.centerTextElement.Text = strCenter
			End If

			Me.centerTextElement.Rect = Me.RectInsideBorders
			Me.centerTextElement.TextHAlign = HAlign.Center
			If partsCount >= 3 Then
				strRight = footerSplit(2)
				Me.topRightTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

				If Me.topRightTextElement Is Nothing Then
					Me.topRightTextElement = New TextUIElement(Me, strRight)
				Else
					Me.topRightTextElement.Text = strRight
				End If
				Me.topRightTextElement.Rect = Me.RectInsideBorders
				Me.topRightTextElement.TextHAlign = HAlign.Right
				' Children go in right, then center, then left, and the left element is added
				' last in every case.
				Me.ChildElements.Add(Me.topRightTextElement)
			End If
			Me.ChildElements.Add(Me.centerTextElement)
		End If
		Me.ChildElements.Add(topLeftTextElement)

	End Sub

	''' <summary>
	''' Only printer and print-layout origins are handled here; every other origin is passed to
	''' the base class, and a missing image draws nothing.
	''' </summary>
	Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
		'Optimizations
		'
		If drawParams.AppearanceData.ImageBackgroundOrigin <> Win.ImageBackgroundOrigin.Printer AndAlso drawParams.AppearanceData.ImageBackgroundOrigin <> Win.ImageBackgroundOrigin.PrintLayout Then
			MyBase.DrawImageBackground(drawParams)
			Return
		End If

		If drawParams.AppearanceData.ImageBackground Is Nothing Then
			Return
		End If

		Dim elem As Infragistics.Win.UIElement

		Dim insideRect As Rectangle = Me.RectInsideBorders

		Dim contextRect As Rectangle

		If Not insideRect.IntersectsWith(drawParams.InvalidRect) Then
			Return
		End If

		Dim clipRect As Rectangle = insideRect
		Dim originRect As New Rectangle(0, 0, 0, 0)

		' compute origin rect
		'
		Select Case drawParams.AppearanceData.ImageBackgroundOrigin
			Case Win.ImageBackgroundOrigin.Printer, Win.ImageBackgroundOrigin.PrintLayout
				originRect = insideRect

				' The image is positioned against the grid element's inside rectangle, so the
				' footer shows its slice of an image laid over the whole printed layout;
				' without that ancestor the footer's own rectangle is used.
				elem = Me.GetAncestor(GetType(UltraGridUIElement))

				If Not elem Is Nothing Then
					originRect = elem.RectInsideBorders
				End If
		End Select

		contextRect = originRect

		' Save off the old clip region
		'
		Dim oldClip As Region = drawParams.Graphics.Clip

		Dim newClip As Region = New Region(clipRect)
		drawParams.Graphics.IntersectClip(newClip)
		newClip.Dispose()

		Select Case drawParams.AppearanceData.ImageBackgroundStyle

			Case Win.ImageBackgroundStyle.Tiled
				Dim imageRect As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)
				Dim i As Integer
				Dim j As Integer

				Dim bottom As Integer = contextRect.Bottom
				Dim right As Integer = contextRect.Right

				' tile image
				'
				i = contextRect.Top

				' Tiles step from the context rectangle's top-left corner in image-sized
				' steps, skipping rows before the clip and stopping once past it; with
				' 50-pixel-high tiles from 0 and a clip from 700 to 750, rows at 650, 700 and
				' 750 are drawn and 800 ends the loop.
				While i < bottom
					If i > clipRect.Bottom Then
						Exit While
					End If
					If i + imageRect.Height >= clipRect.Top Then
						j = contextRect.Left
						While j < right
							If j > clipRect.Right Then
								Exit While
							End If
							If j + imageRect.Width >= clipRect.Left Then
								drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, j, i, imageRect.Width, imageRect.Height)
							End If
							j += imageRect.Width
						End While
					End If
					i += imageRect.Height
				End While

			Case Win.ImageBackgroundStyle.Centered
				Dim imageRect As New Rectangle(0, 0, drawParams.AppearanceData.ImageBackground.Width, drawParams.AppearanceData.ImageBackground.Height)
				' The image keeps its own size, is centered on the context rectangle, and is
				' drawn only if that position meets the repaint area.
				DrawUtility.AdjustHAlign(HAlign.Center, imageRect, contextRect)
				DrawUtility.AdjustVAlign(VAlign.Middle, imageRect, contextRect)

				If imageRect.IntersectsWith(drawParams.InvalidRect) Then
					drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, imageRect)
				End If

			Case Win.ImageBackgroundStyle.Stretched
				' Stretched and any unlisted style scale the image to fill the whole context
				' rectangle, with the clip limiting what reaches the footer.
				drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, contextRect)

			Case Else
				drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, contextRect)

		End Select

		If Not oldClip Is Nothing Then
			drawParams.Graphics.Clip = oldClip
			oldClip.Dispose()
		End If


	End Sub

End Class
