''' <summary>
''' Draws one grid cell and chooses its children in PositionChildElements. A button-style column
''' gets a single button, and an Image value gets a scaled image. Otherwise the cell gets the
''' column editor's embeddable element, optionally preceded by an edit button. Row is read from
''' the parent element's context and Column from PrimaryContext. Most members dereference Column
''' without a null check, so SetPrimaryColumn has to run first. Mouse-down handling is shared
''' between OnMouseDown and a hook on the embeddable element.
''' </summary>
Public Class CellUIElement
    Inherits UIElement
    ' private members
    '
    Private _hoverHandled As Boolean = False
    ''' <summary>
    ''' Set only when this element showed the grid tooltip, so OnMouseLeave hides the tooltip
    ''' just for cells that opened it. _hoverHandled is set once a hover has shown a tooltip and
    ''' is cleared again in OnMouseEnter, so each entry gets one tooltip.
    ''' </summary>
    Private toolTipShown As Boolean = False

    ''' <summary>
    ''' Font created for the text tooltip shown by this element; released in OnMouseLeave.
    ''' </summary>
    Private toolTipFont As Font = Nothing

    ''' <summary>
    ''' Holds the sum of the layout's and the column's child-element cache versions as seen by
    ''' the last PositionChildElements. VerifiedCellChildElementsCacheVersion exposes it.
    ''' </summary>
    Private _verifiedChildElementsCacheVersion As Integer = 0

    ''' <summary>
    ''' The delegate is created once and kept, so RemoveHandler receives the same instance that
    ''' AddHandler registered. _hookedEmbeddableElement is the one element currently subscribed.
    ''' </summary>
    Private _handleEmbeddableMouseDownDelegate As EmbeddableMouseDownEventHandler = Nothing
    Private _hookedEmbeddableElement As EmbeddableUIElementBase = Nothing

    Friend Sub New(ByVal parent As UIElement)
        MyBase.New(parent)
    End Sub

    Friend Sub SetPrimaryColumn(ByVal primaryColumn As UltraGridColumn)
        ' Column reads this back with TryCast, so passing Nothing makes Column return Nothing.
        Me.PrimaryContext = primaryColumn
    End Sub

    Friend ReadOnly Property VerifiedCellChildElementsCacheVersion() As Integer
        Get
            Return Me._verifiedChildElementsCacheVersion
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            ' Not stored on the element; it is resolved from the parent's context on every
            ' access. DirectCast returns Nothing when the lookup finds nothing.
            Return DirectCast(Me.Parent.GetContext(GetType(UltraGridRow)), UltraGridRow)
        End Get
    End Property

    Public ReadOnly Property Column() As UltraGridColumn
        Get
            ' Nothing until SetPrimaryColumn has stored an UltraGridColumn in PrimaryContext.
            Return TryCast(Me.PrimaryContext, UltraGridColumn)
        End Get
    End Property

    Protected Overrides ReadOnly Property DrawsFocusRect() As Boolean
        Get
            ' The focus rectangle needs an existing, active cell. Cell may be Nothing because
            ' its getter swallows lookup failures.
            If Not Me.HasCell OrElse Me.Cell Is Nothing OrElse Not Me.Cell.IsActiveCell Then Return False

            ' Button-style cells never draw it, whatever their state.
            If Column.IsColumnStyleButton Then Return False

            ' While editing, the rectangle is only kept for a DropDownList cell whose value
            ' list exists and is closed. Any other style, a missing list, or an open dropdown
            ' suppresses it.
            If Me.Cell.IsInEditMode AndAlso ( _
                (Column.StyleResolved <> ColumnStyle.DropDownList) OrElse (Column.ValueList Is Nothing) OrElse (Column.ValueList.IsDroppedDown) _
                ) Then
                Return False
            End If

            Dim activeCell As UltraGridCell = Me.Cell
            ' A cell shown in several split scroll regions draws the focus rectangle only in
            ' the copy whose row and column regions are both the grid's active ones.
            Dim rowRegion As RowScrollRegion = TryCast(MyBase.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            Dim colRegion As ColScrollRegion = TryCast(MyBase.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

            Return rowRegion Is activeCell.Layout.Grid.ActiveRowScrollRegion AndAlso colRegion Is activeCell.Layout.Grid.ActiveColScrollRegion
        End Get
    End Property

    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
        ' Only button-style cells paint an image background here, and not when themes are in
        ' use. Every other cell returns without calling the base.
        If Not Me.Column.IsColumnStyleButton Then
            Return
        End If

        ' If using windows xp themes, don't draw the image background.
        ' 
        If Me.Column.IsColumnStyleButton AndAlso drawParams.UsesThemes Then
            Return
        End If

        MyBase.DrawImageBackground(drawParams)
    End Sub

    Protected Overrides Sub DrawBackColor(ByRef drawParams As UIElementDrawParams)
        ' Same rule as DrawImageBackground: only a non-themed button-style cell lets the base
        ' paint the back color.
        If Not Me.Column.IsColumnStyleButton Then
            Return
        End If

        If Me.Column.IsColumnStyleButton AndAlso drawParams.UsesThemes Then
            Return
        End If

        MyBase.DrawBackColor(drawParams)
    End Sub

    Public ReadOnly Property HasCell() As Boolean
        Get
            ' Delegates to the row, so this throws if the parent context yields no row.
            Return Me.Row.HasCell(Me.Column)
        End Get
    End Property

    Public ReadOnly Property Cell() As UltraGridCell
        Get
            ' Any exception from the cells lookup is swallowed and turned into Nothing.
            ' Callers such as DrawsFocusRect and HandleEmbeddableMouseDown test for Nothing
            ' instead of catching.
            Try
                Return Me.Row.Cells(Me.Column)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Overrides Function GetContext(ByVal type As Type, ByVal checkParentElementContexts As Boolean) As Object
        ' Requests for UltraGridCell are answered with Cell, which may be Nothing. Every other
        ' type falls through to the base lookup.
        If type Is GetType(UltraGridCell) Then
            Return Me.Cell
        End If

        Return MyBase.GetContext(type, checkParentElementContexts)
    End Function

    ' Returns the first embeddable element among the child elements.
    ' 
    Friend Function GetEmbeddableChild() As EmbeddableUIElementBase
        ' Returns Nothing when there are no children or none is embeddable.
        ' PositionChildElements calls this before clearing the collection so the old editor
        ' element can be offered for reuse.
        If Not (MyBase.ChildElements Is Nothing) Then
            Dim i As Integer = 0
            While i < MyBase.ChildElements.Count
                Dim element As UIElement = MyBase.ChildElements(i)

                If TypeOf element Is EmbeddableUIElementBase Then
                    Return TryCast(element, EmbeddableUIElementBase)
                End If

                i += 1
            End While
        End If

        Return Nothing
    End Function

    ' Hooks into the mouse down of the embeddable element so the mouse down message
    ' can be eaten when the cell has just entered edit mode.
    ' 
    Private Sub InitializeEmbeddableMouseDownHandling(ByVal element As EmbeddableUIElementBase)
        ' The delegate is created on first use only and is never replaced afterwards.
        If Me._handleEmbeddableMouseDownDelegate Is Nothing Then
            Me._handleEmbeddableMouseDownDelegate = New EmbeddableMouseDownEventHandler(AddressOf Me.HandleEmbeddableMouseDown)
        End If

        ' The previous element is always unhooked first. Calling this again with the same
        ' element removes and re-adds the handler, leaving exactly one subscription per
        ' element.
        If Me._hookedEmbeddableElement IsNot Nothing Then
            RemoveHandler Me._hookedEmbeddableElement.MouseDown, Me._handleEmbeddableMouseDownDelegate
            Me._hookedEmbeddableElement = Nothing
        End If

        ' Passing Nothing just leaves no element hooked.
        If element IsNot Nothing Then
            AddHandler element.MouseDown, Me._handleEmbeddableMouseDownDelegate
            Me._hookedEmbeddableElement = element
        End If
    End Sub

    ' When the cell enters edit mode from within the mouse down of the embeddable element,
    ' eat the mouse down message, otherwise the editor would close its dropdown right away.
    ' 
    Private Sub HandleEmbeddableMouseDown(ByVal sender As Object, ByVal e As EmbeddableMouseDownEventArgs)
        ' All three come from context lookups and may be Nothing. In that case the mouse down
        ' is left untouched.
        Dim ownerCell As UltraGridCell = Me.Cell
        Dim ownerColumn As UltraGridColumn = Me.Column
        Dim ownerRow As UltraGridRow = Me.Row

        If ownerRow Is Nothing OrElse ownerColumn Is Nothing OrElse ownerCell Is Nothing Then
            Return
        End If

        ' Left button: this may start edit mode. Other buttons only keep or end an existing
        ' edit.
        If e.MouseArgs.Button = System.Windows.Forms.MouseButtons.Left Then

            ' With the control key pressed the grid handles the mouse down.
            ' 
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then
                Return
            End If

            ' Edit mode starts when the press hit the editor's button part or the band's click
            ' action is Edit. It also requires that the cell is not already editing and is
            ' allowed to enter edit mode.
            If (e.IsButton OrElse CellClickAction.Edit = ownerColumn.Band.CellClickActionResolved) _
                AndAlso (Not ownerCell.IsInEditMode AndAlso ownerCell.CanEnterEditMode) Then

                ' Edit mode is entered before focusing, because
                ' FocusNewlyPositionedEmbeddableElement acts only on a cell that is already in
                ' edit mode.
                ownerCell.TryActivateEdit(True, True)

                Me.FocusNewlyPositionedEmbeddableElement()

                ' Eat the message, otherwise the editor closes the dropdown. For example 
                ' comboboxes open the dropdown on WM_LBUTTONDOWN.
                e.EatMessage = True
            End If
        Else
            ' Right or middle press: if this cell is the active one and editing, focus stays
            ' on its editor and the message is eaten. Otherwise whatever cell is active,
            ' possibly a different one, leaves edit mode and the press passes through.
            Dim activeCell As UltraGridCell = Me.Column.Layout.ActiveCell

            If activeCell Is ownerCell AndAlso ownerCell.IsInEditMode Then
                Me.FocusNewlyPositionedEmbeddableElement()
                e.EatMessage = True
            Else
                If Not activeCell Is Nothing Then
                    activeCell.ExitEditMode()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the children on each call, reusing existing elements where possible. The
    ''' branches are tried in order. A visible button returns early. An edit button only narrows
    ''' the remaining area. A drawable Image value returns early with an image element. Anything
    ''' else gets the column editor's element.
    ''' </summary>
    Protected Overrides Sub PositionChildElements()
        Dim ownerRow As UltraGridRow = Me.Row
        Dim ownerColumn As UltraGridColumn = Me.Column

        ' The sum is stored on every positioning, even when an early return follows.
        Me._verifiedChildElementsCacheVersion = ownerRow.Band.Layout.CellChildElementsCacheVersion + ownerColumn.CellChildElementsCacheVersion

        ' Extract the existing elements so that they can be re-used during positioning
        ' of the child elements.
        Dim embeddableElement As EmbeddableUIElementBase = Nothing
        ' The existing button, edit button and image elements are pulled out of the collection
        ' so the matching branch below can reuse them instead of allocating new ones.
        Dim cellButtonElement As CellButtonUIElement = Nothing
        Dim editButtonElement As EditButtonUIElement = Nothing
        Dim imageElement As ImageUIElement = Nothing

        ' GetEmbeddableChild has to run before Clear, or the current editor element would be
        ' lost. Clearing means each branch adds only its own children.
        If Not Me.childElementsCollection Is Nothing Then
            cellButtonElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(CellButtonUIElement), True), CellButtonUIElement)
            editButtonElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(EditButtonUIElement), True), EditButtonUIElement)
            imageElement = DirectCast(UIElement.ExtractExistingElement(Me.childElementsCollection, GetType(ImageUIElement), True), ImageUIElement)
            embeddableElement = Me.GetEmbeddableChild()

            Me.childElementsCollection.Clear()
        End If

        ' The regions feed the visibility checks below and the test for the element currently
        ' being edited.
        Dim rowRegion As RowScrollRegion = DirectCast(Me.Parent.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
        Dim colRegion As ColScrollRegion = DirectCast(Me.Parent.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

        ' When the grid is not an UltraGrid, no cell button or edit button is created and the
        ' editor element is positioned with enabled left False.
        Dim ultra As Boolean = TypeOf ownerColumn.Layout.Grid Is UltraGrid

        ' Use the Inset rect as the rect for the cell button and the image 
        ' within it.
        Dim elementRect As Rectangle = Me.RectInsideBorders

        ' The button fills the whole inset area and is the only child. No image or editor is
        ' added for a button-style cell.
        If ultra AndAlso ownerColumn.IsColumnStyleButton AndAlso ownerColumn.IsButtonAreaVisible(ownerRow, rowRegion, colRegion) Then
            ' only create a button element if we have none to reuse
            ' 
            If cellButtonElement Is Nothing Then
                cellButtonElement = New CellButtonUIElement(Me)
            End If

            cellButtonElement.Rect = elementRect

            ' finally add the element to the collection
            '
            Me.ChildElements.Add(cellButtonElement)

            ' ok, don't add any other elements, just the button
            Return
        End If

        Dim appearance As AppearanceData = New AppearanceData()
        Dim flags As AppearancePropFlags = CType(&H1FFFFFFFFL, AppearancePropFlags)
        ' The appearance resolved here is passed to IsEditButtonVisible, and its TextHAlign
        ' and TextVAlign later place the image.
        Me.InitAppearance(appearance, flags)

        ' No edit button is laid out while the grid is printing.
        If ultra AndAlso ownerColumn.IsColumnStyleEditButton AndAlso ownerColumn.IsEditButtonVisible(ownerRow, appearance, rowRegion, colRegion) AndAlso Not ownerColumn.Layout.Grid.IsPrinting Then

            Dim buttonRect As Rectangle = elementRect
            ' The button takes the right-most scroll-bar-width of the cell, or the whole cell
            ' if it is narrower. Example: left 10, width 100, bar width 17 gives buttonLeft
            ' max(10, 93) = 93, so the button is 17 wide at 93 and the editor area shrinks to
            ' 83. With width 12 instead, buttonLeft stays 10 and the editor area becomes 0
            ' wide.
            Dim buttonLeft As Integer = Math.Max( _
                elementRect.Left, buttonRect.Right - SystemInformation.VerticalScrollBarWidth)
            buttonRect.Width -= buttonLeft - buttonRect.X
            buttonRect.X = buttonLeft

            elementRect.Width = buttonRect.Left - elementRect.Left

            ' Make sure the edit button is displayed outside the scrollable 
            ' region
            If ownerColumn.IsButtonAreaVisible(ownerRow, rowRegion, colRegion) Then
                ' only create a button element if we have none to reuse
                ' 
                If editButtonElement Is Nothing Then
                    editButtonElement = New EditButtonUIElement(Me)
                End If

                ' The editor area stays narrowed even when the button area is not visible and
                ' no edit button is added.
                editButtonElement.Rect = buttonRect

                ' finally add the element to the collection
                '
                Me.ChildElements.Add(editButtonElement)
            End If
        End If

        ' The raw cell value decides the image branch. A non-Image value goes straight to the
        ' editor branch.
        Dim o As Object = ownerRow.GetCellValue(ownerColumn)

        ' Support painting images in the cell.
        '
        If o IsNot Nothing AndAlso TypeOf o Is Image Then
            ' An image whose size or whose cell area is zero in either dimension falls through
            ' to the editor branch instead of returning here.
            Dim img As Image = DirectCast(o, Image)
            Dim bmpSize As Size = img.Size

            ' the current rect represents the cell rect (excluding borders)
            '
            Dim cellRect As Rectangle = elementRect

            ' Cannot scale the image when either the height or width is zero.
            If bmpSize.Height > 0 AndAlso bmpSize.Width > 0 AndAlso cellRect.Height > 0 AndAlso cellRect.Width > 0 Then
                ' adjust rect to exclude borders only if there is room for it
                '
                If cellRect.Height > 4 AndAlso cellRect.Width > 4 Then
                    ' The 1-pixel inset is skipped for cells of 4 pixels or less, so tiny
                    ' cells keep their full area.
                    cellRect.Inflate(-1, -1)
                End If

                ' get the scale factor. we use the smaller of the two since we don't
                ' want to exceed the size and we don't want to scale one dimension
                ' more than the other
                '
                Dim wFactor As Double = cellRect.Width / bmpSize.Width
                ' Example: a 102x22 area is inset to 100x20. For a 50x40 image, wFactor = 2
                ' and hFactor = 0.5, so the scale is 0.5.
                Dim hFactor As Double = cellRect.Height / bmpSize.Height
                Dim scaleFactor As Double = Math.Min(wFactor, hFactor)

                ' only adjust the size if we are shrinking the image
                ' otherwise, we will use the default size
                ' 
                If scaleFactor < 1 Then
                    ' Truncation with a floor of 1 keeps each side at least one pixel. With
                    ' scale 0.5, 50x40 becomes 25x20. A scale of 1 or more leaves the natural
                    ' size, so images are never enlarged.
                    bmpSize.Width = Math.Max(1, CInt(Math.Truncate(scaleFactor * bmpSize.Width)))
                    bmpSize.Height = Math.Max(1, CInt(Math.Truncate(scaleFactor * bmpSize.Height)))
                End If

                ' The rect starts at the top-left of the inset area and is then moved by the
                ' alignment calls below.
                Dim imageElementSize As New Rectangle(cellRect.Location, bmpSize)

                ' create and position the image element
                '
                Dim imageHAlign As HAlign = appearance.TextHAlign
                Dim imageVAlign As VAlign = appearance.TextVAlign
                ' Default alignments mean centered both ways, unlike text alignment, which
                ' keeps the default.
                If imageHAlign = HAlign.Default Then
                    imageHAlign = HAlign.Center
                End If

                If imageVAlign = VAlign.Default Then
                    imageVAlign = VAlign.Middle
                End If

                ' These calls shift imageElementSize inside cellRect according to the resolved
                ' alignment.
                DrawUtility.AdjustHAlign(imageHAlign, imageElementSize, cellRect)
                DrawUtility.AdjustVAlign(imageVAlign, imageElementSize, cellRect)

                ' A reused image element gets the new image, so a changed cell value needs no
                ' new element.
                If imageElement Is Nothing Then
                    imageElement = New ImageUIElement(Me, img)
                Else
                    imageElement.Image = img
                End If

                ' set the scaled flag to true
                '
                imageElement.Scaled = True

                ' Scaled is set on every pass, including on reused elements.
                imageElement.Rect = imageElementSize

                Me.ChildElements.Add(imageElement)
                Return
            End If
        End If

        ' A column without an editor ends up with no children at all in this branch.
        Dim editor As EmbeddableEditorBase = ownerColumn.Editor
        If Not editor Is Nothing Then
            ' enabled stays False unless one of the cases below sets it. For grids other than
            ' UltraGrid it is never set.
            Dim visible As Boolean = True
            Dim enabled As Boolean = False
            If ultra Then
                ' The active cell in the active regions is enabled only if it can be modified,
                ' and only when it is editing or able to enter edit mode.
                If colRegion Is ownerColumn.Layout.ActiveColScrollRegion AndAlso rowRegion Is ownerColumn.Layout.ActiveRowScrollRegion AndAlso ownerRow.HasCell(ownerColumn) AndAlso ownerRow.Cells(ownerColumn).IsActiveCell Then
                    Dim activeCell As UltraGridCell = ownerRow.Cells(ownerColumn)
                    If activeCell.IsInEditMode OrElse activeCell.CanEnterEditMode Then
                        enabled = activeCell.CanBeModified
                        visible = True
                    End If
                ElseIf ownerColumn.IsEditButtonVisible(ownerRow) AndAlso ownerColumn.IsButtonAreaVisible(ownerRow) Then
                    ' For other cells with a visible edit button, the column's
                    ' ButtonDisplayStyle decides whether the editor element is enabled.
                    Select Case ownerColumn.ButtonDisplayStyle
                        Case ButtonDisplayStyle.Always
                            enabled = True
                            visible = True
                        Case ButtonDisplayStyle.OnRowActivate
                            If ownerRow.IsActiveRow Then
                                enabled = True
                                visible = True
                            End If

                        Case ButtonDisplayStyle.OnCellActivate
                            If ownerRow.HasCell(ownerColumn) AndAlso ownerRow.Cells(ownerColumn).IsActiveCell Then
                                enabled = True
                                visible = True
                            End If

                        Case ButtonDisplayStyle.OnMouseEnter
                            ' This compares the live mouse position with this element's rect.
                            ' That is why OnMouseEnter, OnMouseHover and OnMouseLeave dirty
                            ' the child elements: it forces this test to run again.
                            Dim grid As UltraGridBase = ownerColumn.Layout.Grid
                            Dim mouse As Point
                            mouse = CType(grid, Control).PointToClient(Control.MousePosition)
                            If Me.Rect.Contains(mouse) Then
                                enabled = True
                                visible = True
                            End If
                    End Select
                End If
            End If

            ' This reuse rule applies only in the scroll regions where the layout's embeddable
            ' element is being edited, and only when the row really has this cell.
            If colRegion Is ownerColumn.Layout.EmbeddableElementBeingEdited_ColScrollRegion AndAlso rowRegion Is ownerColumn.Layout.EmbeddableElementBeingEdited_RowScrollRegion AndAlso ownerRow.HasCell(ownerColumn) Then
                Dim thisCell As UltraGridCell = ownerRow.Cells(ownerColumn)
                Dim activeCellInGrid As UltraGridCell = ownerColumn.Layout.ActiveCell
                ' While this cell is the active one and editing, the layout's edited element
                ' replaces whatever was extracted above. Otherwise, if the extracted element
                ' is that edited element, it is dropped so this copy gets a fresh one.
                If activeCellInGrid Is thisCell AndAlso thisCell.IsInEditMode Then

                    ' if the cell is being edited, the embeddable element being edited
                    ' is re-used for this element
                    '
                    If ownerColumn.Layout.EmbeddableElementBeingEdited IsNot Nothing Then
                        embeddableElement = ownerColumn.Layout.EmbeddableElementBeingEdited
                    End If
                ElseIf ownerColumn.Layout.EmbeddableElementBeingEdited IsNot Nothing AndAlso embeddableElement Is ownerColumn.Layout.EmbeddableElementBeingEdited Then
                    ' if the cell is not being edited but there is an active embeddable
                    ' element that is tied to the cell, then the element cannot be
                    ' reused and must be recreated
                    ' 
                    embeddableElement = Nothing
                End If
            End If

            ' An element of a different editor cannot be re-used.
            '
            If embeddableElement IsNot Nothing AndAlso embeddableElement.Editor IsNot editor Then
                ' The reuse candidate is dropped if it belongs to a different editor, for
                ' example after the column's editor was replaced.
                embeddableElement = Nothing
            End If

            ' The editor receives the reuse candidate, which may be Nothing. The returned
            ' element is placed in the remaining area, which excludes the edit button.
            embeddableElement = editor.GetEmbeddableElement( _
                    Me, ownerColumn.EditorOwnerInfo, ColumnEditorOwner.CellAsContext(Me), enabled, enabled OrElse visible, False, embeddableElement)

            embeddableElement.Rect = elementRect

            ' add the element to the collection
            '
            Me.ChildElements.Add(embeddableElement)

            ' Hook into the mouse down of the embeddable element so we can eat the message
            ' if we're just entering the edit mode.
            ' See comments in the HandleEmbeddableMouseDown method for more details.
            ' 
            Me.InitializeEmbeddableMouseDownHandling(embeddableElement)
        End If
    End Sub

    Protected Overrides Sub InitAppearance(ByRef appearance As Infragistics.Win.AppearanceData, ByRef requestedProps As Infragistics.Win.AppearancePropFlags)
        ' Cell appearance is resolved by the row for this column. The two False arguments are
        ' passed straight through.
        Me.Row.InitAppearance(Me.Column, appearance, requestedProps, False, False)
    End Sub


    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            ' All cells of a band share the band's resolved cell border style.
            Return Me.Column.Band.BorderStyleCellResolved
        End Get
    End Property

    ' If the row and the cells have special separate borders with a cell spacing of zero,
    ' get rid of the border sides that are drawn by the row or the adjacent cell.
    '
    Public Overrides ReadOnly Property BorderSides() As System.Windows.Forms.Border3DSide
        Get
            ' Sides are only trimmed when cell spacing is 0 and both the cell and the row use
            ' a special separate border style. Example: a row top of 10 and a cell top of 11
            ' remove the cell's top side.
            Dim sides As Border3DSide = Border3DSide.All
            Dim cellBorderStyle As UIElementBorderStyle = Me.BorderStyle
            If 0 = Me.Column.Band.CellSpacingResolved AndAlso Me.Column.Layout.IsBorderStyleSpecialSeparate(cellBorderStyle) Then

                ' Get the parent element of type RowCellAreaUIElement. This represents the row. 
                ' 
                Dim rowElement As UIElement = Me.GetAncestor(GetType(RowCellAreaUIElement))

                If Me.Column.Layout.IsBorderStyleSpecialSeparate(rowElement.BorderStyle) Then
                    Dim rowRect As Rectangle = rowElement.Rect
                    Dim cellRect As Rectangle = Me.Rect

                    If rowRect.Top + 1 = cellRect.Top Then sides = sides Xor Border3DSide.Top
                    If rowRect.Bottom - 1 = cellRect.Bottom Then sides = sides Xor Border3DSide.Bottom
                    If rowRect.Left + 1 = cellRect.Left Then sides = sides Xor Border3DSide.Left
                    If rowRect.Right - 1 = cellRect.Right Then sides = sides Xor Border3DSide.Right
                End If

                ' Every column except the last item drops its right side under the same
                ' spacing and style condition.
                If Not Me.Column.LastItem Then sides = sides Xor Border3DSide.Right
            End If

            Return sides
        End Get
    End Property

    Protected Overrides Function OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean

        Return MyBase.OnMouseUp(e)
    End Function


    Private Sub FocusNewlyPositionedEmbeddableElement()
        ' Only acts for an UltraGrid whose active cell is this cell, is in edit mode, and
        ' holds focus.
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)

        ' Only do the following when the grid has focus because otherwise this will end up
        ' stealing the focus from other controls.
        '
        If Not grid Is Nothing AndAlso grid.ActiveCell Is Me.Cell AndAlso _
            Me.Cell.IsInEditMode AndAlso grid.Focused Then
            Dim embeddableEditor As EmbeddableEditorBase = Me.Column.Editor
            If Not embeddableEditor Is Nothing AndAlso embeddableEditor.CanFocus AndAlso _
                embeddableEditor.IsInEditMode Then

                Try
                    ' For editor types that pass the HasSamePublicKey check, a UI permission
                    ' is asserted before focusing. An exception from either step is caught and
                    ' ignored, so a failed focus leaves edit mode as it is.
                    If Infragistics.Shared.DisposableObject.HasSamePublicKey(embeddableEditor.GetType()) Then
                        Dim uiPerm As System.Security.Permissions.UIPermission = New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                        uiPerm.Assert()
                    End If

                    embeddableEditor.Focus()
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' The empty override keeps the base click processing from running for cells. Clicks are
    ''' handled in OnMouseDown and the embeddable hook.
    ''' </summary>
    Protected Overrides Sub OnClick()
    End Sub

    Protected Overrides Function OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs, ByVal adjustableArea As Boolean, ByRef captureMouseForElement As UIElement) As Boolean
        ' The base runs first. Its result is what gets returned when the press lands on the
        ' embeddable element or is not a plain left press.
        Dim ret As Boolean = MyBase.OnMouseDown(e, adjustableArea, captureMouseForElement)

        Dim clickedCell As UltraGridCell = Me.Cell

        If Not adjustableArea AndAlso System.Windows.Forms.MouseButtons.Left = e.Button Then

            ' If the mouse down occurred over the embeddable element, the element
            ' handles it.
            '
            Dim clickedElement As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
            ' Presses inside the embeddable element's rect are handled by
            ' HandleEmbeddableMouseDown through the MouseDown hook, so this method does
            ' nothing more for them.
            If Not clickedElement Is Nothing Then
                If clickedElement.Rect.Contains(e.X, e.Y) Then
                    Return ret
                End If
            End If

            ' Returning False lets the grid process Ctrl+click.
            If (System.Windows.Forms.Control.ModifierKeys And Keys.Control) = Keys.Control Then

                ' Let the grid process the mouse down.
                ' 
                Return False

            ElseIf CellClickAction.Edit = Me.Column.Band.CellClickActionResolved Then
                ' This reaches cells outside the editor, such as the edit button area. It
                ' returns True to report that the press was handled here.
                clickedCell.TryActivateEdit(True, True)

                Me.FocusNewlyPositionedEmbeddableElement()
                Return True

            End If

            ' Any other click action returns False without starting edit mode.
            Return False
        Else
            ' This path covers right and middle presses and any press over an adjustable area.
            ' It mirrors the non-left branch of HandleEmbeddableMouseDown, without eating
            ' messages.
            Dim activeCell As UltraGridCell = Me.Column.Layout.ActiveCell

            If activeCell Is clickedCell AndAlso clickedCell.IsInEditMode Then
                Me.FocusNewlyPositionedEmbeddableElement()
            Else
                If Not activeCell Is Nothing Then
                    activeCell.ExitEditMode()
                End If
            End If

        End If

        Return ret
    End Function

    ''' <summary>
    ''' Measures the cell's display text with the resolved font, wrapping and alignment, and
    ''' returns a rect sized to the text. The rect starts at the text element's position and is
    ''' then shifted horizontally by the alignment. An empty rect means there is nothing to
    ''' show.
    ''' </summary>
    Private Function GetToolTipRect(ByVal element As DependentTextUIElement) As Rectangle

        Dim ownerColumn As UltraGridColumn = Me.Column
        If ownerColumn Is Nothing Then
            Return Rectangle.Empty
        End If

        ' Nothing and empty text both yield an empty rect, which OnMouseHover treats as no
        ' tooltip.
        Dim cellString As String = ownerColumn.GetCellText(Me.Row)

        If cellString Is Nothing Then
            cellString = String.Empty
        End If

        If cellString.Length < 1 Then
            Return Rectangle.Empty
        End If

        Dim appdata As New AppearanceData
        Dim appearanceRect As Rectangle = Rectangle.Empty
        Me.Row.ResolveCellAppearance(Me.Column, appearanceRect, appdata)

        ' A text element with no inner area also yields an empty rect.
        Dim textBounds As Rectangle = element.RectInsideBorders

        If textBounds.IsEmpty Then
            Return Rectangle.Empty
        End If

        ' get the font information
        '
        Dim textFont As Font = CType(Me.Column.Layout.Grid, Control).Font
        ' A separate font is created only when the appearance carries font data. It is
        ' disposed after measuring, while the grid's own font is never disposed.
        Dim ownedFont As Font = Nothing

        If appdata.HasFontData Then
            ownedFont = appdata.CreateFont(textFont)

            If Not ownedFont Is Nothing Then
                textFont = ownedFont
            End If
        End If

        ' create a string format based on the appearance data 
        ' 
        Dim format As StringFormat
        ' Single-line text elements measure without wrapping. Vertical ones measure with
        ' vertical text direction.
        Dim textFlags As StringFormatFlags = CType(0, StringFormatFlags)

        If Not element.MultiLine Then
            textFlags = StringFormatFlags.NoWrap
        End If

        If element.Vertical Then
            textFlags = textFlags Or StringFormatFlags.DirectionVertical
        End If

        format = New StringFormat(textFlags)

        ' set the alignment based on the appdata
        '
        Select Case appdata.TextHAlign
            ' HAlign.Default matches no case, so the StringFormat keeps its default near
            ' alignment.
            Case HAlign.Left
                format.Alignment = StringAlignment.Near

            Case HAlign.Right
                format.Alignment = StringAlignment.Far

            Case HAlign.Center
                format.Alignment = StringAlignment.Center

        End Select

        ' set the vertical alignment based on the appdata
        '
        Select Case appdata.TextVAlign
            Case VAlign.Top
                format.LineAlignment = StringAlignment.Near

            Case VAlign.Bottom
                format.LineAlignment = StringAlignment.Far

            Case VAlign.Middle
                format.LineAlignment = StringAlignment.Center

        End Select

        ' create a graphics object
        '
        Dim g As Graphics = CType(ownerColumn.Layout.Grid, Control).CreateGraphics
        ' MeasureString returns a SizeF, and ToSize truncates it to whole pixels.
        Dim sz As Size

        ' measure the string
        '
        sz = g.MeasureString(cellString, textFont, textBounds.Location, format).ToSize

        ' dispose of the created font and graphics objects
        '
        g.Dispose()
        format.Dispose()

        ' Only the font created here is disposed. The graphics object was disposed just above.
        If Not ownedFont Is Nothing Then
            ownedFont.Dispose()
        End If

        ' update rect
        '
        textBounds.Size = sz

        ' Left alignment adds a 2-pixel offset. Right alignment ends 2 pixels inside this
        ' element's right edge. Center adds half the difference between this element's width
        ' and the text width: a width of 100 with 60-pixel text gives +20. Default alignment
        ' leaves X unchanged.
        Dim x As Integer
        Dim y As Integer
        Select Case appdata.TextHAlign
            Case HAlign.Left
                textBounds.Offset(2, 0)

            Case HAlign.Right
                textBounds.X = Me.Rect.Right - textBounds.Width - 2

            Case HAlign.Center
                x = textBounds.Width
                y = Me.Rect.Width
                textBounds.X += (y - x) \ 2

        End Select

        Return textBounds

    End Function

    Protected Overrides ReadOnly Property WantsMouseHoverNotification() As Boolean
        Get
            ' Always True, so OnMouseHover runs for every cell element.
            Return True
        End Get
    End Property

    Protected Overrides Sub OnMouseHover()
        ' since we've already handled this, don't do anything else
        '
        If Me._hoverHandled Then
            ' Once a tooltip has been shown, later hovers do nothing until OnMouseEnter clears
            ' the flag.
            Return
        End If

        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        grid.PointToClient(System.Windows.Forms.Control.MousePosition)

        ' Dirty the child elements so the elements get a chance to be
        ' displayed depending on their button display style.
        ' 
        If ButtonDisplayStyle.OnMouseEnter = Me.Column.ButtonDisplayStyle Then
            ' Only OnMouseEnter-style editors depend on the mouse position during positioning,
            ' so other styles skip the re-layout.
            MyBase.DirtyChildElements()
        End If

        Dim showToolTip As Boolean = False

        ' check if tooltips for cells are enabled
        '
        If (TipStyle.Hide <> Me.Column.Band.TipStyleCellResolved) Then

            ' Cells that are editing never get a tooltip. Cells that are missing or not
            ' editing are checked.
            If Not Me.HasCell OrElse Me.Cell Is Nothing OrElse Not Me.Cell.IsInEditMode Then

                Dim embeddableCellElement As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
                If Not (embeddableCellElement Is Nothing) Then

                    ' With an embeddable element present, the editor's own IsDataFullyVisible
                    ' decides.
                    showToolTip = Not (embeddableCellElement.IsDataFullyVisible)
                Else

                    Dim dependentTextElement As DependentTextUIElement = DirectCast(Me.GetDescendant(GetType(DependentTextUIElement)), DependentTextUIElement)
                    Dim band As UltraGridBand = Me.Column.Band

                    ' With neither an embeddable element nor a text element, showToolTip stays
                    ' False.
                    If Not dependentTextElement Is Nothing AndAlso Not band Is Nothing Then

                        Dim appdata As Infragistics.Win.AppearanceData = New AppearanceData
                        Dim appearanceRect As Rectangle = Rectangle.Empty
                        Me.Row.ResolveCellAppearance(Me.Column, appearanceRect, appdata)

                        ' compare the text size to the visible area of the cell
                        ' 
                        Dim visibleRect As Rectangle = MyBase.ClipRect
                        ' The available area is the part of the text element that is not
                        ' clipped, for example by the edge of a scroll region.
                        visibleRect.Intersect(dependentTextElement.Rect)

                        Dim availWidth As Integer = visibleRect.Width
                        Dim availHeight As Integer = visibleRect.Height

                        Dim textRect As Rectangle = Me.GetToolTipRect(dependentTextElement)

                        If textRect.IsEmpty Then
                            showToolTip = False
                        Else
                            ' The measured rect is tightened by 1 pixel per side horizontally
                            ' and 2 vertically, then widened by 1. For example, 80x16 at
                            ' (12,5) becomes 79x12 at (13,7). A visible width of 75 would then
                            ' show the tooltip.
                            textRect.Inflate(-1, -2)
                            textRect.Width += 1

                            ' The tooltip shows when the text pokes out on either side, is at
                            ' least as wide as the visible width, or is taller than the
                            ' visible height.
                            If textRect.Left < visibleRect.Left OrElse textRect.Right > visibleRect.Right OrElse textRect.Width >= availWidth OrElse textRect.Height > availHeight Then

                                showToolTip = True
                            Else
                                showToolTip = False
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' _hoverHandled is set whenever a tooltip was wanted, even if the grid has no tooltip
        ' tool.
        If showToolTip Then

            Dim cellToolTip As ToolTip = grid.TooltipTool
            If Not cellToolTip Is Nothing Then
                Dim embeddableElement As EmbeddableUIElementBase = DirectCast(Me.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
                If Not embeddableElement Is Nothing Then
                    ' For editor content, the tooltip covers the whole cell rect converted to
                    ' screen coordinates. The editor, owner and context are passed so the
                    ' tooltip can render the value itself.
                    Dim elementRect As Rectangle = Me.Rect

                    cellToolTip.Show( _
                           grid.RectangleToScreen(elementRect), _
                           True, _
                           True, True, _
                           Rectangle.Empty, _
                           False, _
                           False, _
                           embeddableElement.Editor, _
                           embeddableElement.Owner, _
                           embeddableElement.OwnerContext)
                    Me.toolTipShown = True
                Else
                    Dim dependentTextElement As Infragistics.Win.UltraWinGrid.DependentTextUIElement = DirectCast(Me.GetDescendant(GetType(DependentTextUIElement)), DependentTextUIElement)
                    If Not dependentTextElement Is Nothing Then
                        ' get the font information
                        '
                        Dim appdata As Infragistics.Win.AppearanceData = New AppearanceData
                        Dim appearanceRect As Rectangle = Rectangle.Empty
                        Me.Row.ResolveCellAppearance(Me.Column, appearanceRect, appdata)

                        Dim tipFont As Font = CType(Me.Column.Layout.Grid, Control).Font
                        ' The tooltip font follows the cell's resolved appearance font when
                        ' one can be created, and otherwise uses the grid font.
                        Dim createdFont As Font = appdata.CreateFont(tipFont)

                        If Not createdFont Is Nothing Then
                            tipFont = createdFont
                        End If

                        Dim clip As Rectangle = MyBase.ClipRect

                        Dim textRect As Rectangle = Me.GetToolTipRect(dependentTextElement)

                        ' The tooltip is pinned to the clip rect's left edge, 1 pixel above
                        ' its top.
                        textRect.X = clip.X
                        textRect.Y = clip.Y - 1

                        ' The tooltip is never shorter than the visible part of the cell.
                        If textRect.Height < clip.Height Then
                            textRect.Height = clip.Height
                        End If

                        Dim cellText As String = Me.Column.GetCellText(Me.Row)

                        ' The rect is computed in grid client coordinates, so it is converted
                        ' to screen coordinates before Show.
                        textRect = CType(Me.Column.Layout.Grid, Control).RectangleToScreen(textRect)

                        cellToolTip.SetMargin(1, 1, 1, 1)
                        cellToolTip.ToolTipText = cellText
                        cellToolTip.Font = tipFont

                        cellToolTip.Show(textRect, _
                           0, _
                           False, False, True, _
                           Rectangle.Empty, _
                           False, False)

                        Me.toolTipShown = True

                        Me.toolTipFont = createdFont
                    End If

                End If
            End If
            ' flag the fact that we can ignore further hovers over this element
            '
            Me._hoverHandled = True
        End If

    End Sub


    ''' <summary>
    ''' Clearing _hoverHandled lets the next hover in this entry evaluate the tooltip again.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter()
        ' Dirty the child elements so the embeddable element can be shown
        ' depending on the column's ButtonDisplayStyle.
        '
        MyBase.DirtyChildElements()

        Me._hoverHandled = False
    End Sub

    Protected Overrides Sub OnMouseLeave()
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)

        If grid Is Nothing Then
            Return
        End If

        ' Only a tooltip this element showed is hidden. The flag is reset before hiding.
        If Me.toolTipShown AndAlso grid.HasTooltipTool Then
            Me.toolTipShown = False
            Dim gridToolTip As ToolTip = grid.TooltipTool

            If Not gridToolTip Is Nothing Then
                gridToolTip.Hide()
            End If

            If Not Me.toolTipFont Is Nothing Then
                If Not gridToolTip Is Nothing AndAlso gridToolTip.Font Is Me.toolTipFont Then
                    gridToolTip.Font = grid.Font
                End If
                Me.toolTipFont.Dispose()
                Me.toolTipFont = Nothing
            End If
        End If

        ' Re-positioning with the mouse now outside lets OnMouseEnter-style editors drop back
        ' to disabled.
        MyBase.DirtyChildElements()
    End Sub ' OnMouseLeave

    Public Overrides ReadOnly Property SelectableItem() As Infragistics.Shared.ISelectableItem
        Get
            ' In RowSelect mode the selectable item is the row.
            If CellClickAction.RowSelect = Me.Column.Band.CellClickActionResolved Then
                ' Under RowSelect, clicking a cell selects its row, so the row is reported as
                ' the selectable item.
                Return Me.Row
            Else
                Return Me.Cell
            End If
        End Get
    End Property

End Class
