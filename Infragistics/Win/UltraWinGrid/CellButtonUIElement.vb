Imports System
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Ui element that represent a CellButton
''' </summary>
''' <remarks>
''' <p class="body">Instances of the <see cref="CellButtonUIElement"/> are the child elements of <see cref="EmbeddableUIElementBase"></see> elements and represent the buttons 
''' that an end user may click in order to invoke the default actions for those buttons within the grid elements.  By invoking the button's <see cref="ButtonUIElementBase.OnClick"></see> event, 
''' CellButtons behave in a fashion similar to that of standard windows buttons.  This is valuable because it allows you to access or control the user's interaction 
''' with the component in a similar fashion to that of buttons like those found on windows forms.</p>
''' </remarks>
''' <seealso cref="CellButtonUIElement.IsPressed"></seealso>
Public Class CellButtonUIElement
    Inherits ButtonUIElementBase

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parent">Parent</param>
    Friend Sub New(ByVal parent As CellUIElement)
        ' PositionChildElements casts Parent to CellUIElement with DirectCast, so the button
        ' depends on being given a cell element here.
        MyBase.New(parent)
    End Sub


    ''' <summary>
    ''' Returns the <see cref="Column"></see> object of the cell.
    ''' </summary>
    Public ReadOnly Property Column() As UltraGridColumn
        Get
            ' The column is looked up through the element context on every call, the same way
            ' as in the edit button's Column property.
            Return DirectCast(Me.GetContext(GetType(UltraGridColumn), True), UltraGridColumn)
        End Get
    End Property

    ''' <summary>
    ''' Initializes the appearance for this UIElement
    ''' </summary>
    ''' <param name="appearance"></param>
    ''' <param name="requestedProps"></param>
    ''' <remarks>
    ''' <p class="body">The InitAppearance method is a method that is called when the UltraGrid needs to determine part, or all, of the 
    ''' properties of an AppearanceData object that is bound to an UIElement.</p>
    ''' </remarks>
    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        ' The column's cell appearance is resolved first, and then the same ByRef appearance
        ' and flags go to the base class.
        Me.Column.ResolveCellAppearance(appearance, requestedProps)

        MyBase.InitAppearance(appearance, requestedProps)
    End Sub

    ''' <summary>
    ''' Positions the child elements of this CellButtonUIElement
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The PositionChildElements method is called to position any child elements of this object.</p>
    ''' </remarks>
    Protected Overrides Sub PositionChildElements()
        ' Marks the layout as current, then keeps the old children so that the image and text
        ' elements can be reused from them.
        Me.childElementsCollectionDirty = False
        Dim oldChildElements As UIElementsCollection = Me.ChildElements

        ' With the field cleared, the ChildElements calls below fill a fresh collection.
        Me.childElementsCollection = Nothing

        ' DirectCast raises an InvalidCastException if the parent is not a CellUIElement.
        Dim cellElement As CellUIElement = DirectCast(MyBase.Parent, CellUIElement)

        Dim appearance As New AppearanceData()
        Dim requestedProps As AppearancePropFlags = CType(8589934591L, AppearancePropFlags)
        ' The appearance is resolved through this class's InitAppearance, so the column's cell
        ' appearance decides the image used below.
        Me.InitAppearance(appearance, requestedProps)

        ' The area inside the button borders is the starting area, the same as for the edit
        ' button.
        Dim clipRect As Rectangle = Me.RectInsideBorders


        Dim remainingRect As Rectangle = clipRect

        ' remainingRect goes to the column header's AdjustContentRect first, so the header's
        ' content rules decide the area that the image and text share.
        cellElement.Column.Header.AdjustContentRect(remainingRect)
        Dim imageRect As Rectangle

        ' get image if specified and position it
        '
        Dim buttonImage As Image = appearance.GetImage(DirectCast(Me.Control, UltraGridBase).ImageList)

        If buttonImage IsNot Nothing Then
            ' The image starts from the whole remaining area. PositionImageRect sets its final
            ' rectangle and reports whether the image had to be scaled.
            imageRect = remainingRect
            Dim imageScaled As Boolean = cellElement.Column.Header.PositionImageRect(remainingRect, imageRect, appearance)

            ' An image element from the previous layout is reused when one exists.
            Dim imageElement As ImageUIElement = DirectCast( _
            UIElement.ExtractExistingElement(oldChildElements, GetType(ImageUIElement), True), _
            ImageUIElement)

            If imageElement Is Nothing Then
                imageElement = New ImageUIElement(Me, buttonImage)
            End If

            imageElement.Rect = imageRect
            imageElement.Scaled = imageScaled

            ' With no image there is no image child, but the text element is still added
            ' below.
            Me.ChildElements.Add(imageElement)
        End If

        ' AdjustTextRect runs on the area left after image placement, whether or not there was
        ' an image.
        cellElement.Column.Header.AdjustTextRect(remainingRect)
        Dim textElement As DependentTextUIElement = DirectCast( _
            UIElement.ExtractExistingElement(oldChildElements, GetType(DependentTextUIElement), True), _
            DependentTextUIElement)

        ' A new text element is bound to the cell element's row. A reused one is rebound with
        ' InitProvider, so its text comes from the row the cell element now shows.
        If textElement Is Nothing Then
            textElement = New DependentTextUIElement(Me, cellElement.Row)
        Else
            textElement.InitProvider(cellElement.Row)
        End If

        ' The text takes the remaining area, and because it is added after the image, the
        ' image always comes first in child order.
        textElement.Rect = remainingRect
        Me.ChildElements.Add(textElement)

        ' mark all child elements that are currently in the collection to be removed
        '
        oldChildElements.Clear()
    End Sub

    ''' <summary>
    ''' Overridden. Does nothing for this UIElement.
    ''' </summary>
    ''' <param name="drawParams">The draw params</param>
    Protected Overrides Sub DrawImageBackground(ByRef drawParams As UIElementDrawParams)
    End Sub

    ''' <summary>
    ''' Overriden. Returns true as long as the cell is active.
    ''' </summary>
    Protected Overrides ReadOnly Property DrawsFocusRect() As Boolean
        Get
            ' The cell element is found by walking up the ancestors instead of assuming it is
            ' the direct parent.
            Dim cellElement As CellUIElement = TryCast(MyBase.GetAncestor(GetType(CellUIElement)), CellUIElement)
            ' No focus rectangle is drawn when there is no cell element, when it has no cell,
            ' or when the cell is not the active cell.
            If cellElement Is Nothing OrElse _
                Not cellElement.HasCell OrElse _
                Nothing Is cellElement.Cell OrElse _
                Not cellElement.Cell.IsActiveCell Then

                Return False
            End If

            Dim cell As UltraGridCell = cellElement.Cell

            ' Both scroll regions come from this element's own context, so they are the pair
            ' of regions the button is drawn in.
            Dim uiRegion As RowScrollRegion = TryCast(MyBase.GetContext(GetType(RowScrollRegion)), RowScrollRegion)
            Dim uiColRegion As ColScrollRegion = TryCast(MyBase.GetContext(GetType(ColScrollRegion)), ColScrollRegion)

            ' The focus rectangle is drawn only when both of the button's scroll regions are
            ' the grid's active ones. When the active cell is drawn in several scroll regions,
            ' this means only one copy shows focus.
            Return uiRegion Is cell.Layout.Grid.ActiveRowScrollRegion AndAlso _
                uiColRegion Is cell.Layout.Grid.ActiveColScrollRegion
        End Get
    End Property

    ''' <summary>
    ''' Returns a boolean value that indicates whether the CellButtonUIElement is pressed.
    ''' </summary>
    ''' <value>
    '''   <c>True</c> if this instance is pressed; otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <p class="body"><seealso cref="ButtonUIElementBase.ButtonState">ButtonState</seealso> property.</p>
    ''' </remarks>
    Public ReadOnly Property IsPressed() As Boolean
        Get
            ' The button counts as pressed only when ButtonState equals 3 exactly, so any
            ' extra flag makes this False. EditButtonUIElement.IsPressed differs: it masks the
            ' value first.
            Return Me.ButtonState = CType(3, UIElementButtonState)
        End Get
    End Property

    ''' <summary>
    ''' Handles a mouse click on the button
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The OnClick event will be fired when this element is clicked in the UI.</p>
    ''' </remarks>
    Protected Overrides Sub OnClick()
        ' Forwards the click to the cell's HandleButtonClick only when the parent is a cell
        ' element; otherwise the click is ignored.
        If TypeOf MyBase.Parent Is CellUIElement Then
            DirectCast(MyBase.Parent, CellUIElement).Cell.HandleButtonClick()
        End If
    End Sub
End Class
