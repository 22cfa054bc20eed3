Imports System
Imports System.Drawing

''' <summary>
''' Ui element that represent an EditButton
''' </summary>
''' <remarks>
''' <p class="body">Instances of the <see cref="EditButtonUIElement"/> are the child elements of <see cref="EmbeddableUIElementBase"></see> elements and represent the buttons 
''' that an end user may click in order to invoke the default actions for those buttons within the grid elements.  By invoking the button's <see cref="ButtonUIElementBase.OnClick"></see> event, 
''' EditorButtons behave in a fashion similar to that of standard windows buttons.  This is valuable because it allows you to access or control the user's interaction 
''' with the component in a similar fashion to that of buttons like those found on windows forms.</p>
''' </remarks>
''' <seealso cref="EditButtonUIElement.IsPressed"></seealso>
Public Class EditButtonUIElement
    Inherits ButtonUIElementBase

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parent">Parent</param>
    Friend Sub New(ByVal parent As CellUIElement)
        ' The parent is typed as CellUIElement here, and OnClick checks that the Parent has
        ' this type before it forwards a click.
        MyBase.New(parent)
    End Sub

    ''' <summary>
    ''' Returns the <see cref="Column"></see> object of the cell.
    ''' </summary>
    Public ReadOnly Property Column() As UltraGridColumn
        Get
            ' The column is looked up through the element's context on each access rather than
            ' being stored in a field.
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
        ' The column's cell appearance is resolved first. The same ByRef appearance and flags
        ' then go to the base class, so the base works on what the column has already filled
        ' in.
        Me.Column.ResolveCellAppearance(appearance, requestedProps)

        MyBase.InitAppearance(appearance, requestedProps)
    End Sub

    ''' <summary>
    ''' Positions the child elements of this EditButtonUIElement
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The PositionChildElements method is called to position any child elements of this object.</p>
    ''' </remarks>
    Protected Overrides Sub PositionChildElements()
        ' Clearing the dirty flag first marks the layout as current before the children are
        ' rebuilt.
        Me.childElementsCollectionDirty = False
        ' The previous children are kept here so that an existing ImageUIElement can be reused
        ' instead of being allocated on every layout pass.
        Dim oldChildElements As UIElementsCollection = Me.ChildElements

        ' Takes the old image element, if there is one, out of the old collection. The result
        ' is Nothing when the button had no image child last time.
        Dim imageElement As ImageUIElement = DirectCast(UIElement.ExtractExistingElement(oldChildElements, GetType(ImageUIElement), True), ImageUIElement)

        ' Clearing the field makes the later ChildElements access start from a new collection,
        ' while oldChildElements still holds the previous children.
        Me.childElementsCollection = Nothing

        Dim appearance As New AppearanceData()
        Dim requestedProps As AppearancePropFlags = CType(8589934591L, AppearancePropFlags)
        ' The appearance is resolved through this class's own InitAppearance, so the column's
        ' cell settings decide the image and the alignments used below.
        Me.InitAppearance(appearance, requestedProps)

        ' The grid's ImageList is passed to GetImage. When no image results, no child is added
        ' and the button ends with an empty child list.
        Dim buttonImage As Image = appearance.GetImage(DirectCast(Me.Control, UltraGridBase).ImageList)

        If Not buttonImage Is Nothing Then
            ' The image is confined to the area inside the button's borders.
            Dim imageRect As Rectangle = Me.RectInsideBorders
            Dim adjustedImageRect As Rectangle = New Rectangle(imageRect.Location, buttonImage.Size)


            ' Use image size if appropriate
            '
            Dim adjustedImageSize As System.Drawing.Size = buttonImage.Size

            ' Scaled stays False when the image fits as it is.
            Dim scaled As Boolean = False

            ' Shrinking happens only when the image is wider or taller than the area. A
            ' smaller image is never enlarged.
            If adjustedImageSize.Width > imageRect.Width OrElse adjustedImageSize.Height > imageRect.Height Then
                Dim isize As Double = CType(imageRect.Width, Double) / CType(adjustedImageSize.Width, Double)
                Dim jsize As Double = CType(imageRect.Height, Double) / CType(adjustedImageSize.Height, Double)
                ' Taking the smaller of the two ratios keeps the aspect ratio. For example, a
                ' 32x32 image in a 16x24 area gives ratios 0.5 and 0.75, so the scale is 0.5
                ' and the image rect becomes 16x16.
                Dim scale As Double = Math.Min(isize, jsize)

                If scale < 1 Then
                    ' Fix truncates the result. Math.Max keeps each side at least one pixel,
                    ' because a zero-wide or zero-high area gives a ratio of 0 and would
                    ' otherwise produce a zero size.
                    adjustedImageRect.Width = Math.Max(1, CInt(Fix(scale * adjustedImageSize.Width)))
                    adjustedImageRect.Height = Math.Max(1, CInt(Fix(scale * adjustedImageSize.Height)))

                    scaled = True
                End If
            End If

            ' When an alignment is left at Default, the image is centred on that axis.
            Dim imageHAlign As HAlign = If(appearance.ImageHAlign <> HAlign.Default, appearance.ImageHAlign, HAlign.Center)
            Dim imageVAlign As VAlign = If(appearance.ImageVAlign <> VAlign.Default, appearance.ImageVAlign, VAlign.Middle)

            ' position image within button
            '
            DrawUtility.AdjustHAlign(imageHAlign, adjustedImageRect, imageRect)
            DrawUtility.AdjustVAlign(imageVAlign, adjustedImageRect, imageRect)

            ' A new ImageUIElement is built only when none could be reused from the old
            ' children.
            If imageElement Is Nothing Then
                imageElement = New ImageUIElement(Me, buttonImage)
            End If

            imageElement.Rect = adjustedImageRect
            imageElement.Scaled = scaled

            ' The element is added to the new collection that was started when the field was
            ' cleared.
            Me.ChildElements.Add(imageElement)
        End If

        ' Mark all child elements that are currently in the collection to be removed
        '
        oldChildElements.Clear()
    End Sub

    ''' <summary>
    '''       Handles a mouse click on the button
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">The OnClick event will be fired when this element is clicked in the UI.</p>
    ''' </remarks>
    Protected Overrides Sub OnClick()
        ' The click is forwarded only when the parent is a cell element, and the cell's
        ' HandleButtonClick does the work. With any other parent the click does nothing.
        If TypeOf MyBase.Parent Is CellUIElement Then
            DirectCast(MyBase.Parent, CellUIElement).Cell.HandleButtonClick()
        End If
    End Sub

    ''' <summary>
    ''' Overridden. Does nothing for this UIElement
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This method can be overridden to change the appearance of the focus rectangle.</p>
    ''' </remarks>
    Protected Overrides Sub DrawFocus(ByRef drawParams As UIElementDrawParams)
    End Sub

    ''' <summary>
    ''' Returns a boolean value that indicates whether the EditButtonUIElement is pressed.
    ''' </summary>
    ''' <value>
    '''   <c>True</c> if this instance is pressed; otherwise, <c>False</c>.
    ''' </value>
    ''' <remarks>
    ''' <p class="body"><seealso cref="ButtonUIElementBase.ButtonState">ButtonState</seealso> property.</p>
    ''' </remarks>
    Public ReadOnly Property IsPressed() As Boolean
        Get
            ' The button counts as pressed when both of the two lowest bits of ButtonState are
            ' set, and other bits are ignored. CellButtonUIElement.IsPressed differs: it
            ' requires the value to be exactly 3.
            Return (CInt(Me.ButtonState) And 3) = 3
        End Get
    End Property
End Class
