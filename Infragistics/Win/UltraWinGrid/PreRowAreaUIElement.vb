Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports Infragistics.Win

' Implemented special support for pre-row area to always be shown regardless of
' ExpansionIndicator on the band.
' We need a distinct element for this because we don't want to use the row
' select ui element as the base class for this. This is because we don't
' want any selection areas to be drawn on pre-row area, but with the
' row select UI element, the selectable area (the whole row minus the expansion
' indicator) is drawn.
'
Public Class PreRowAreaUIElement
	Inherits UIElement

#Region " Constructor "

	Public Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
	End Sub

#End Region

	Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
		' DrawForeground draws the connector lines in this border color, which is the layout's
		' row connector color for both the flat and 3D base colors.
		appearance.BorderColor = Me.Row.Band.Layout.RowConnectorColor
		appearance.BorderColor3DBase = appearance.BorderColor
	End Sub


#Region " Properties "

	Public ReadOnly Property Row() As Infragistics.Win.UltraWinGrid.UltraGridRow
		Get
			' The row comes from the parent element's context, so this element must sit under
			' one that supplies an UltraGridRow.
			Return CType(Me.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
		End Get
	End Property

	Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
		Get
			' We don't want the base ui element class to draw the selectable area
			' based on the pre-row area. We are handling all the drawing ourselves
			'
			Return Nothing
		End Get
	End Property

#End Region


#Region " Rect Calculation Methods "

	Protected Overrides Sub PositionChildElements()

		' Rows without an expansion indicator get no children; otherwise one indicator element
		' is reused or created.
		If Not Me.Row.HasExpansionIndicator Then
			If Not Me.childElementsCollection Is Nothing AndAlso Me.childElementsCollection.Count > 0 Then
				Me.childElementsCollection.Clear()
			End If

			Return
		End If

		Dim expansionIndicator As ExpansionIndicatorUIElement = Nothing
		If Not Me.childElementsCollection Is Nothing AndAlso Me.childElementsCollection.Count > 0 Then
			expansionIndicator = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(ExpansionIndicatorUIElement), False), ExpansionIndicatorUIElement)
		End If

		If expansionIndicator Is Nothing Then
			expansionIndicator = New ExpansionIndicatorUIElement(Me)
			Me.ChildElements.Add(expansionIndicator)
		End If

		' The indicator is centered on the middle of the connector indentation and one pixel
		' below vertical center; with an indentation of 20 and a size of 10, an area at Left
		' 100, Top 200, Height 20 gives an indicator at X 105, Y 206, sized 10 by 10.
		expansionIndicator.Rect = New Rectangle(Me.Rect.Left + UltraGridBand.IndentationRowConnector \ 2 - UltraGridBand.ExpansionIndicatorSize \ 2, Me.Rect.Top + 1 + (Me.Rect.Height - UltraGridBand.ExpansionIndicatorSize) \ 2, UltraGridBand.ExpansionIndicatorSize, UltraGridBand.ExpansionIndicatorSize)
	End Sub

#End Region

	''' <summary>
	''' Both background overrides paint nothing, so only the connector lines and the indicator
	''' show in this area.
	''' </summary>
	Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
	End Sub

	Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
	End Sub

#Region " Draw Foreground Methods "

	Protected Overrides Sub DrawForeground(ByRef drawParams As UIElementDrawParams)

		' Draw row connectors
		'
		Dim currentRow As UltraGridRow = Me.Row

		' If this is the last row in the group, or this is the only row
		' not need to draw the connector because expansion indicator's 
		' setting is never.
		'
		If TypeOf currentRow.ParentRow Is UltraGridGroupByRow AndAlso Not currentRow.HasExpansionIndicator Then
			' Under a group-by row, a row without its own indicator draws no connector when
			' its band never shows indicators or when it has no sibling on either side.
			If ShowExpansionIndicator.Never = currentRow.Band.ExpansionIndicatorResolved OrElse (Not currentRow.HasNextSibling(False, True) AndAlso Not currentRow.HasPrevSibling(False, True)) Then
				Return
			End If
		End If

		If Not drawParams.InvalidRect.IntersectsWith(rectValue) Then
			Return
		End If

		Dim connectorRect As Rectangle = rectValue

		Dim x As Integer
		' The line sits at the vertical middle, rounded down after adding one: Top 200 and
		' Bottom 220 give y 210.
		Dim y As Integer = (connectorRect.Top + connectorRect.Bottom + 1) \ 2

		Dim band As UltraGridBand = Me.Row.Band

		' Connectors appear only in multi-band view styles or when the band always shows
		' indicators, and only in an UltraGrid; a root band that is not last in its group is
		' dropped again when its setting is Never or Default.
		Dim drawBandLabels As Boolean = band.Layout.ViewStyleImpl.IsMultiBandDisplay

		If Not drawBandLabels AndAlso band.ExpansionIndicatorResolved = ShowExpansionIndicator.Always Then
			drawBandLabels = True
		End If

		If Not TypeOf band.Layout.Grid Is UltraGrid Then
			drawBandLabels = False
		End If

		If drawBandLabels AndAlso band.ParentBand Is Nothing AndAlso Not band.IsLastBandInGroup() Then
			If band.ExpansionIndicatorResolved = ShowExpansionIndicator.Never OrElse band.ExpansionIndicatorResolved = ShowExpansionIndicator.Default Then
				drawBandLabels = False
			End If
		End If

		If Not drawBandLabels Then
			Return
		End If

		' In multi-row tiers, a child row with no previous sibling and no merged cell above
		' starts at the left edge; otherwise a row with a parent, sibling, merged cell or
		' child starts half the indentation plus one pixel in, and any other row draws
		' nothing.
		If currentRow.Band.Layout.ViewStyleImpl.HasMultiRowTiers AndAlso Not currentRow.ParentRow Is Nothing AndAlso Not currentRow.HasPrevSibling(False, True) AndAlso Not currentRow.HasMergedCellAbove(True) Then
			' this is the case where the row in the upper tier has no preceding sibling, so don't 
			' indent it because there is nothing to connect to
			x = connectorRect.Left
		ElseIf Not currentRow.ParentRow Is Nothing OrElse currentRow.HasNextSibling(False, True) OrElse currentRow.HasPrevSibling(False, True) OrElse currentRow.HasMergedCellBelow(True) OrElse currentRow.HasMergedCellAbove(True) OrElse currentRow.HasChild(True) Then
			x = connectorRect.Left + UltraGridBand.IndentationRowConnector \ 2 + 1
		Else
			Return
		End If


		' To take the indentation in between the expansion indicator and the
		' row connectors,
		'
		If currentRow.HasExpansionIndicator Then
			' In a vertical band view with an indicator, the line starts a further half
			' indicator width to the right.
			If currentRow.Layout.ViewStyleBand = ViewStyleBand.Vertical Then
				connectorRect.X = x + UltraGridBand.ExpansionIndicatorSize \ 2
			Else
				connectorRect.X = x
			End If
		Else
			connectorRect.X = x
		End If

		' The line runs from its start to the element's right edge inclusive, one pixel high,
		' drawn as a top border.
		connectorRect.Width = 1 + Me.Rect.Right - connectorRect.Left

		connectorRect.Y = y
		connectorRect.Height = 1

		Dim connectorSides As Border3DSide = Border3DSide.Top
		Dim connectorBorderStyle As UIElementBorderStyle = currentRow.Band.Layout.RowConnectorBorderStyle

		Dim widthReduction As Integer

		Select Case connectorBorderStyle
			Case UIElementBorderStyle.Dotted, UIElementBorderStyle.Dashed
				' Dotted and dashed lines start later by the absolute pen origin of the column
				' scroll region, while the right end stays put.
				widthReduction = Math.Abs(CType(Me.Parent.GetContext(GetType(ColScrollRegion)), ColScrollRegion).PenOrigin)
				connectorRect.X += widthReduction
				connectorRect.Width -= widthReduction

			Case UIElementBorderStyle.InsetSoft
				' Goes out the bottom
				connectorRect.Height += 1
				' InsetSoft grows the line to two pixels downward and draws both top and
				' bottom sides.
				connectorSides = connectorSides Or Border3DSide.Bottom

			Case UIElementBorderStyle.RaisedSoft
				' Goes up and out the bottom
				connectorRect.Y -= 1
				' RaisedSoft moves the line up a pixel and grows it to two, also drawing top
				' and bottom.
				connectorRect.Height += 1
				connectorSides = connectorSides Or Border3DSide.Bottom

		End Select

		drawParams.DrawBorders(connectorBorderStyle, connectorSides, drawParams.AppearanceData.BorderColor, connectorRect, drawParams.InvalidRect)

	End Sub

#End Region


#Region " Border Style Overrides "

	Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
		Get
			' The area draws no border of its own, and BorderSides reports no sides either.
			Return UIElementBorderStyle.None
		End Get
	End Property

	Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
		Get
			Return CType(0, System.Windows.Forms.Border3DSide)
		End Get
	End Property

#End Region

End Class
