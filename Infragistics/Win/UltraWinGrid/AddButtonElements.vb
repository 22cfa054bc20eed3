Imports System.Drawing

Public Class AddNewBoxUIElement
	Inherits UIElement

	Private addNewBoxTextProvider_ As AddNewBoxTextProvider

	Friend Sub New(ByVal parent As UIElement)
		MyBase.New(parent)
		addNewBoxTextProvider_ = New AddNewBoxTextProvider(Me)
	End Sub

	Public ReadOnly Property AddNewBox() As AddNewBox
		Get

			' The box comes from the parent's layout, not from the PrimaryContext set by
			' SetAddNewBox, so the parent element must be an UltraGridUIElement or this cast
			' fails.
			Return CType(Me.parentElement, UltraGridUIElement).Layout.AddNewBox

		End Get
	End Property

	Friend Sub SetAddNewBox(ByVal box As AddNewBox)
		Me.PrimaryContext = box
	End Sub

	''' <summary>
	''' Requests for either AddNewBox or SpecialBoxBase are answered with the PrimaryContext;
	''' every other type falls through to the base lookup.
	''' </summary>
	Public Overrides Function GetContext(ByVal type As System.Type, ByVal checkParentElementContexts As Boolean) As Object
		If type Is GetType(AddNewBox) Then
			Return Me.PrimaryContext
		End If

		If type Is GetType(SpecialBoxBase) Then
			Return Me.PrimaryContext
		End If

		Return MyBase.GetContext(type, checkParentElementContexts)
	End Function

	Public Overrides ReadOnly Property BorderStyle() As Infragistics.Win.UIElementBorderStyle
		Get
			' With no box, or with the box left at Default, the border is drawn Dotted.
			If Me.AddNewBox Is Nothing OrElse Me.AddNewBox.BorderStyle = UIElementBorderStyle.Default Then
				Return UIElementBorderStyle.Dotted
			Else
				Return Me.AddNewBox.BorderStyle
			End If
		End Get
	End Property

	Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
		Me.AddNewBox.ResolveAppearance(appearance, requestedProps)
	End Sub

	''' <summary>
	''' The old child collection is kept in a local and the element's own collection cleared, so
	''' each pass rebuilds the children in layout order from elements taken back out of the old
	''' list.
	''' </summary>
	Protected Overrides Sub PositionChildElements()
		Dim childElements As UIElementsCollection = Me.ChildElements

		' Elements are reused from the existing element collection.
		' 
		Me.childElementsCollection = Nothing


		Dim aNewBox As AddNewBox = Me.AddNewBox

		' With no box the children stay empty, because the collection was already cleared.
		If Nothing Is aNewBox Then Return

		Dim rect As Rectangle = Me.RectInsideBorders
		Dim promptTextSize As Size = aNewBox.PromptSize

		Dim buttonSizeBase As Size = New System.Drawing.Size(Me.AddNewBox.GetTextBestSize("WWWWy"), aNewBox.ButtonHeight)

		' Support for new 3D ButtonStyle.
		' 
		Dim buttonBorderWidth As Integer = Me.AddNewBox.Layout.Get3DBorderThickness(Me.AddNewBox.ButtonStyleResolved)

		' Buttons are the base height plus 3 plus both borders, e.g. a ButtonHeight of 20 with
		' 2-pixel 3D borders gives 27.
		Dim transformedButtonHeight As Integer = buttonSizeBase.Height + 3 + 2 * buttonBorderWidth

		' Save the clip rect in a temporary rect.
		Dim clipRect As Rectangle = Me.ClipRectChildren

		' The prompt is laid out only when both its dimensions are positive; otherwise the
		' buttons start at the clip rect's left edge.
		If promptTextSize.Height > 0 AndAlso promptTextSize.Width > 0 Then
			' Assume single line text element
			'
			Dim newTextRect As New Rectangle
			newTextRect.X = clipRect.Left + 4
			If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
				newTextRect.Y = clipRect.Top + 4
			Else
				newTextRect.Y = clipRect.Top + 2
			End If

			newTextRect.Width = promptTextSize.Width + 2
			newTextRect.Height = promptTextSize.Height + 2

			' The prompt moves down by the amount the buttons are taller than the text, e.g.
			' 27 against 15 moves it 12 pixels.
			If transformedButtonHeight > promptTextSize.Height Then
				newTextRect.Offset(0, transformedButtonHeight - promptTextSize.Height)
			End If

			' An existing text element is reused when one is left in the old collection; all
			' text elements here share the one provider, so only its Text needs updating.
			Dim textElement As DependentTextUIElement = CType(DependentTextUIElement.ExtractExistingElement(childElements, GetType(DependentTextUIElement), True), DependentTextUIElement)

			If Nothing Is textElement Then
				textElement = New DependentTextUIElement(Me, addNewBoxTextProvider_)
			End If

			addNewBoxTextProvider_.Text = Me.AddNewBox.Prompt


			textElement.Rect = newTextRect

			' Add the newly created text element to the child elements
			'
			Me.ChildElements.Add(textElement)

			' Take the rectangle of the newly added text element and remove it from 
			' the area available for the buttons.
			clipRect.X = newTextRect.Right + 4
		End If

		' Without bands the box holds only the prompt.
		If Not Nothing Is Me.AddNewBox.Layout.Bands Then
			' buttonRect is not reset per band: Width and Height are reassigned, but X and Y
			' carry over, so each Offset below moves the new button relative to where the
			' previous one was put.
			Dim buttonRect As Rectangle = clipRect
			Dim lastButtonRect As Rectangle = New Rectangle
			Dim associatedButtonRect As Rectangle = New Rectangle

			Dim lastBand As UltraGridBand = Nothing
			' The last button placed at each hierarchical level, indexed by that level, so
			' children can find their parent's button and siblings can align with each other.
			Dim uiElements(Me.AddNewBox.Layout.MaxBandDepthEnforced - 1) As UIElement
			Dim lastBandLevel As Integer = 0

			' Get rect for each band button.
			If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
				' The gap grows past the minimum only when the prompt is taller than the
				' buttons, e.g. a 40-pixel prompt with 27-pixel buttons gives 13.
				buttonRect.Y += System.Math.Max(AddNewBox.MINOFFSET_NEWBUTTON_Y, promptTextSize.Height - transformedButtonHeight)
			Else
				buttonRect.Y += System.Math.Max(AddNewBox.MINOFFSET_NEWCOMPACT_Y, promptTextSize.Height - transformedButtonHeight)
			End If

			Dim i As Integer
			For i = 0 To Me.AddNewBox.Layout.Bands.Count - 1
				Dim band As UltraGridBand = Me.AddNewBox.Layout.Bands(i)

				If band.HiddenResolved Then
					Continue For
				End If

				Dim buttonWidth As Integer
				Dim buttonCaption As String = band.AddButtonCaptionResolved

				' The width is the larger of the caption width and the base "WWWWy" width,
				' plus 8 and both borders, e.g. 50 against 40 with 2-pixel borders gives 62.
				If buttonCaption.Length > 0 Then
					buttonWidth = Me.AddNewBox.GetTextBestSize(buttonCaption)
				Else
					buttonWidth = buttonSizeBase.Width
				End If

				' Support for new 3D ButtonStyle.
				' 
				buttonRect.Width = System.Math.Max(buttonWidth, buttonSizeBase.Width) + 8 + 2 * buttonBorderWidth
				buttonRect.Height = transformedButtonHeight
				' Despite its name this holds the current band's level from here on.
				lastBandLevel = band.HierarchicalLevel

				' The first visible band has no predecessor, so it keeps the starting rect and
				' gets no connector.
				If Not Nothing Is lastBand Then
					' Make sure the element exists for the assoc button rect
					'
					If Nothing Is uiElements(lastBandLevel - 1) Then
						Continue For
					End If

					' The button one level up is the origin of this band's connector.
					associatedButtonRect = uiElements(lastBandLevel - 1).Rect

					' For a sibling of the previous band, Standard style places the button
					' below the last button, aligned with the left of the earlier button at
					' this level; Compact style puts it to the right of the last button.
					If lastBand.ParentBand Is band.ParentBand Then
						Dim siblingButtonRect As Rectangle = uiElements(lastBandLevel).Rect

						If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
							' The X offset lands the left edge on the sibling's left, and the
							' Y offset sets the top to the last button's bottom plus the child
							' gap.
							buttonRect.Offset(siblingButtonRect.Left - buttonRect.Left, lastButtonRect.Bottom + AddNewBox.MINOFFSET_NEWBUTTONCHILD_Y - buttonRect.Top)
						Else
							buttonRect.Offset(lastButtonRect.Width + AddNewBox.MINOFFSET_NEWCOMPACT_X, 0)
						End If
					Else
						' Returning to a shallower level is laid out the same way as a
						' sibling, under the earlier button at this level.
						If lastBandLevel < lastBand.HierarchicalLevel Then
							Dim siblingButtonRect As Rectangle = uiElements(lastBandLevel).Rect

							If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
								buttonRect.Offset(siblingButtonRect.Left - buttonRect.Left, lastButtonRect.Bottom + AddNewBox.MINOFFSET_NEWBUTTONCHILD_Y - buttonRect.Top)
							Else
								buttonRect.Offset(lastButtonRect.Width + AddNewBox.MINOFFSET_NEWCOMPACT_X, 0)
							End If
						Else
							' A deeper child in Standard style is indented right by the last
							' width plus the indent, and moved down from the previous button's
							' position.
							If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
								buttonRect.Offset(lastButtonRect.Width + AddNewBox.MINOFFSET_NEWBUTTONINDENT_X, AddNewBox.MINOFFSET_NEWBUTTON_Y)
							Else
								buttonRect.Offset(lastButtonRect.Width + AddNewBox.MINOFFSET_NEWCOMPACT_X, 0)
							End If
						End If
					End If

					' Add a line connecting the last button to the current one. If the band
					' isn't the same then also add the right angle line.
					' Get the rect of the last band at the offset level of this band. This will
					' be the origin of the lines for the set-off button.
					'
					Dim connectorRect As Rectangle = New Rectangle
					' Standard connectors span from under the parent button, inset from its
					' right, to the new button's left edge, stopping above the button's
					' bottom.
					If Not Me.AddNewBox Is Nothing AndAlso Me.AddNewBox.Style = AddNewBoxStyle.Standard Then
						connectorRect.Y = associatedButtonRect.Bottom
						connectorRect.X = associatedButtonRect.Right - AddNewBox.MINOFFSET_NEWBUTTON_X
						connectorRect.Width = buttonRect.Left - connectorRect.Left
						connectorRect.Height = buttonRect.Bottom - AddNewBox.MINOFFSET_CONNECTOR_Y - connectorRect.Top
					Else
						' Compact connectors are a 1-pixel line at the button's middle, e.g.
						' top 10 and height 27 give Y 22, from the previous button's right
						' edge to this one's left.
						connectorRect.Y = buttonRect.Top + buttonRect.Height \ 2 - 1
						connectorRect.X = lastButtonRect.Right
						connectorRect.Width = buttonRect.Left - connectorRect.Left
						connectorRect.Height = 1
					End If

					Dim connectorElement As ButtonConnectorUIElement = CType(UIElement.ExtractExistingElement(childElements, GetType(ButtonConnectorUIElement), True), ButtonConnectorUIElement)

					If Nothing Is connectorElement Then
						connectorElement = New ButtonConnectorUIElement(Me)
					End If

					connectorElement.Rect = connectorRect

					' Only a connector straddling the box's inner right edge is cut short; one
					' lying wholly past it keeps its full rect.
					If connectorRect.Right > rect.Right AndAlso connectorRect.Left < rect.Right Then
						Dim cr As Rectangle = connectorRect
						cr.Width = rect.Right - connectorRect.Left
						connectorElement.Rect = cr
					End If


					Me.ChildElements.Add(connectorElement)
				End If


				' A reused button is rebound to this band, since the old collection may have
				' held it for a different band.
				Dim button As AddNewRowButtonUIElement = CType(UIElement.ExtractExistingElement(childElements, GetType(AddNewRowButtonUIElement), True), AddNewRowButtonUIElement)

				If Nothing Is button Then
					button = New AddNewRowButtonUIElement(Me, band)
				Else
					button.SetBand(band)
				End If

				button.Rect = buttonRect

				' The same right-edge trimming as for connectors.
				If buttonRect.Right > rect.Right AndAlso buttonRect.Left < rect.Right Then
					Dim buttonRectangle As Rectangle = buttonRect
					buttonRectangle.Width = rect.Right - buttonRect.Left
					button.Rect = buttonRectangle
				End If

				button.Text = band.AddButtonCaptionResolved

				Me.ChildElements.Add(button)

				' Recorded after placement so later bands one level deeper connect to it and
				' later siblings align with it.
				uiElements(lastBandLevel) = button

				lastBand = band

				lastButtonRect = buttonRect
			Next i
		End If
	End Sub
End Class

''' <summary>
''' One button per visible band; the band, held as the PrimaryContext, drives its enabled state,
''' style, appearance, click action and tooltip.
''' </summary>
Public Class AddNewRowButtonUIElement
	Inherits ButtonUIElement
	''' <summary>
	''' The handler added here is removed in OnDispose, so each button stays attached to only
	''' its own click handler.
	''' </summary>
	Friend Sub New(ByVal parent As UIElement, ByVal ownerBand As UltraGridBand)
		MyBase.New(parent)

		Me.SetBand(ownerBand)

		' The grid uses the child elements to report its events, so each
		' button is attached to a handler of its own here.
		'
		AddHandler Me.ElementClick, AddressOf OnMyButtonClicked
	End Sub

	''' <summary>
	''' Called both at construction and when a reused button is moved to another band.
	''' </summary>
	Friend Sub SetBand(ByVal ownerBand As UltraGridBand)
		Me.PrimaryContext = ownerBand
	End Sub

	Protected Overrides Sub OnDispose()
		RemoveHandler Me.ElementClick, AddressOf OnMyButtonClicked
		MyBase.OnDispose()
	End Sub

	Public Overrides ReadOnly Property Enabled() As Boolean
		Get
			Return Band.AddNewBoxButtonEnabledResolved
		End Get
	End Property

	Protected ReadOnly Property Band() As UltraGridBand
		Get
			Return CType(Me.PrimaryContext, UltraGridBand)
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonStyle() As UIElementButtonStyle
		Get
			Return Band.Layout.AddNewBox.ButtonStyleResolved
		End Get
	End Property

	''' <summary>
	''' The box's button appearance is resolved first.
	''' </summary>
	Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
		Band.Layout.AddNewBox.ResolveButtonAppearance(appearance, requestedProps)

		' The And keeps only the requested flags whose bits are set in the mask, so later
		' resolution is asked for fewer properties.
		requestedProps = requestedProps And CType(-65011721L, AppearancePropFlags)
	End Sub

	' Handle positioning the text element...
	'
	Protected Overrides Sub PositionChildElements()
		MyBase.PositionChildElements()

		' If there is a text element then set the prefix to indicate that the
		' first & should be used as the access key instead of an & for display.
		'
		Dim t As TextUIElementBase = Me.textElement

		' When the textElement field is empty, the descendants are searched for a text element
		' instead.
		If Nothing Is t Then
			t = CType(Me.GetDescendant(GetType(TextUIElementBase)), TextUIElementBase)
		End If

		If Not Nothing Is t Then
			t.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
		End If
	End Sub

	Private Sub OnMyButtonClicked(ByVal sender As Object, _
		ByVal e As Infragistics.Win.UIElementEventArgs)

		' Enabled is checked again, so a click on a disabled button starts no new row.
		If Me.Enabled Then
			Band.BeginAddNewRow()
		End If
	End Sub

	Protected Overrides ReadOnly Property WantsMouseHoverNotification() As Boolean
		Get
			' Returning True is what makes OnMouseHover get called.
			Return True
		End Get
	End Property

	Protected Overrides Sub OnMouseHover()
		Dim grid As UltraGrid = TryCast(Band.Layout.Grid, UltraGrid)

		' A tooltip appears only when the band has tooltip text, shown with a 1-pixel margin
		' on every side.
		If Not Nothing Is Band.AddButtonToolTipText Then
			Dim tooltip As Infragistics.Win.ToolTip = grid.TooltipTool
			If Not Nothing Is tooltip Then
				tooltip.SetMargin(1, 1, 1, 1)
				tooltip.ToolTipText = Band.AddButtonToolTipText
				tooltip.Show()
			End If
		End If
	End Sub

	Protected Overrides Sub OnMouseLeave()
		MyBase.OnMouseLeave()

		Dim grid As UltraGrid = TryCast(Band.Layout.Grid, UltraGrid)
		If Nothing Is grid Then Return

		' HasTooltipTool is checked first, so TooltipTool is read only when the grid reports
		' it has one.
		If grid.HasTooltipTool Then
			Dim tooltip As Infragistics.Win.ToolTip = grid.TooltipTool
			If Not Nothing Is tooltip Then tooltip.Hide()
		End If
	End Sub

End Class ' AddNewRowButtonUIElement
