Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports Infragistics.Shared
Imports Infragistics.Shared.Serialization
Imports Infragistics.Win
''' <summary>
''' Builds the printed page header from up to three tab-separated parts of the current logical
''' page's header text, placed left, center and right, and paints a background image anchored to
''' the printed layout.
''' </summary>
Public Class PageHeaderUIElement
	Inherits UIElement

	''' <summary>
	''' Holds the left or only header part; assigned on every layout pass that finds a header
	''' string.
	''' </summary>
	Private middleLeftTextElement As TextUIElement = Nothing
	''' <summary>
	''' Holds the third part; set only when the header has three or more parts.
	''' </summary>
	Private middleRightTextElement As TextUIElement = Nothing
	''' <summary>
	''' Holds the second part; set when there are at least two parts.
	''' </summary>
	Private middleCenterTextElement As TextUIElement = Nothing


	Friend Sub New(ByVal parent As Infragistics.Win.UIElement)
		MyBase.New(parent)

	End Sub
	Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
		Get
			' Each logical page's layout info supplies the header border, independently of the
			' footer's.
			Return Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageHeaderBorderStyle
		End Get

	End Property

	Friend ReadOnly Property Grid() As UltraGrid
		Get
			' DirectCast requires the parent to be an UltraGridUIElement; TryCast gives
			' Nothing when its grid is not an UltraGrid.
			Return TryCast(DirectCast(Me.Parent, UltraGridUIElement).Grid, UltraGrid)
		End Get
	End Property

	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)

		' The print manager merges its header appearance into the data being resolved; with no
		' print manager the appearance stays as passed in.
		If Not Me.Grid.PrintManager Is Nothing Then
			Me.Grid.PrintManager.InitHeaderAppearance(appearance, requestedProps)
		End If
	End Sub


	Protected Overrides Sub PositionChildElements()
		' Old children are kept so their text elements can be reused after the collection is
		' cleared.
		Dim oldChildElements As UIElementsCollection = Me.ChildElements

		' Clear out the child element array
		'
		Me.childElementsCollection.Clear()

		Dim middleText As String = Me.Grid.PrintManager.CurrentPrintingLogicalPageInfo.LogicalPageLayoutInfo.PageHeader
		Dim pageNumberString As String = Me.Grid.PrintManager.CurrentPrintingPageNumber.ToString()
		' A Nothing header string leaves the element empty, since the collection has already
		' been cleared.
		If middleText Is Nothing Then
			Return
		End If
		' The page number replaces each <#> before splitting on tabs; "<#>" TAB "Title" on
		' page 12 gives "12" on the left and "Title" centered, with no right part.
		middleText = middleText.Replace("<#>", pageNumberString)
		Dim middleTextSplit() As String = middleText.Split(ControlChars.Tab)
		Dim partsCount As Integer = middleTextSplit.Length
		Dim strL As String
		Dim strC As String
		Dim strR As String
		If middleTextSplit Is Nothing Then
			Return
		End If
		strL = middleTextSplit(0)
		Dim headerAppearance As New AppearanceData()
		Dim headerRequestedProps As AppearancePropFlags = CType(48L, AppearancePropFlags)

		Me.middleLeftTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

		If Me.middleLeftTextElement Is Nothing Then
			Me.middleLeftTextElement = New TextUIElement(Me, strL)
		Else
			Me.middleLeftTextElement.Text = strL
		End If

		' Left, center and right parts all cover the same inside rectangle and differ only in
		' alignment.
		Me.middleLeftTextElement.Rect = Me.RectInsideBorders
		Me.InitAppearance(headerAppearance, headerRequestedProps)

		' With no tab the left element keeps its default alignment and carries all the text;
		' parts beyond the third are not shown.
		If partsCount <> 1 Then
			Me.middleLeftTextElement.TextHAlign = HAlign.Left
			strC = middleTextSplit(1)
			Me.middleCenterTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

			If Me.middleCenterTextElement Is Nothing Then
				Me.middleCenterTextElement = New TextUIElement(Me, strC)
			Else
				Me.middleCenterTextElement.Text = strC
			End If

			Me.middleCenterTextElement.Rect = Me.RectInsideBorders
			Me.middleCenterTextElement.TextHAlign = HAlign.Center
			If partsCount >= 3 Then
				strR = middleTextSplit(2)
				Me.middleRightTextElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(TextUIElement), True), TextUIElement)

				If Me.middleRightTextElement Is Nothing Then
					Me.middleRightTextElement = New TextUIElement(Me, strR)
				Else
					Me.middleRightTextElement.Text = strR
				End If

				Me.middleRightTextElement.Rect = Me.RectInsideBorders
				Me.middleRightTextElement.TextHAlign = HAlign.Right
				' The right part is added first, then the center, and the left element always
				' last.
				Me.ChildElements.Add(Me.middleRightTextElement)

			End If
			Me.ChildElements.Add(Me.middleCenterTextElement)

		End If
		Me.ChildElements.Add(Me.middleLeftTextElement)

	End Sub

	''' <summary>
	''' Non-print origins use the base drawing; for printer and print-layout origins the image
	''' is placed against the grid element, so header and footer show pieces of one image.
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

		' All work is skipped when the header lies outside the repaint area.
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

				' Falls back to the header's own inside rectangle when no UltraGridUIElement
				' ancestor exists.
				elem = Me.GetAncestor(GetType(UltraGridUIElement))

				If Not elem Is Nothing Then
					originRect = elem.RectInsideBorders
				End If
		End Select

		contextRect = originRect

		' Save off the old clip region
		'
		Dim oldClip As Region = drawParams.Graphics.Clip

		' The clip is narrowed to the header while the image draws and restored afterwards, so
		' only the header's share of the image appears.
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

				' Tiling walks the whole context rectangle but draws only tiles that can reach
				' the clip; with 40-pixel-wide tiles from 0 and a clip from 100 to 180,
				' columns at 80, 120 and 160 are drawn and 200 stops the row.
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
				' Centering keeps the image at its natural size within the context rectangle
				' and draws it only when it meets the repaint area.
				DrawUtility.AdjustHAlign(HAlign.Center, imageRect, contextRect)
				DrawUtility.AdjustVAlign(VAlign.Middle, imageRect, contextRect)

				If imageRect.IntersectsWith(drawParams.InvalidRect) Then
					drawParams.Graphics.DrawImage(drawParams.AppearanceData.ImageBackground, imageRect)
				End If

			Case Win.ImageBackgroundStyle.Stretched
				' Stretched, like any unlisted style, scales the image over the full context
				' rectangle.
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
