#Region "Imports"

Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Shared
Imports Infragistics.Win

#End Region

#Region "DragCursorManager"

Partial Friend Class DragCursorManager

    Private _currentCursor As CursorKind
    Private _dragStrategy As DragStrategyBase = Nothing
    Private _dragWindow As DragImageWindow = Nothing
    Private _grid As UltraGrid = Nothing
    Private _dropIndicator As DropIndicatorWindow = Nothing
    Private _dragType As DragKind = DragKind.None
    Private _dragRect As Rectangle = Rectangle.Empty
    Private _validCursor As Cursor = Nothing
    Private _invalidCursor As Cursor = Nothing

    ''' <summary>
    ''' The drag image window and the drop indicator window are created once per manager, here.
    ''' Constructing the indicator already adds it, hidden, to the grid's form or topmost
    ''' parent.
    ''' </summary>
    Friend Sub New(ByVal grid As UltraGrid)
        Me._grid = grid
        Me._dragStrategy = Nothing
        Me._dragWindow = Nothing
        Me._dragType = DragKind.None
        Me._currentCursor = CursorKind.None
        Me._validCursor = Nothing
        Me._invalidCursor = Nothing
        Me._dropIndicator = Nothing
        Me._dragWindow = New DragImageWindow(Me._grid)
        Me._dropIndicator = New DropIndicatorWindow(Me._grid)
        Me._dragRect = Rectangle.Empty
    End Sub

    Friend ReadOnly Property DragType() As DragKind
        Get
            Return Me._dragType
        End Get
    End Property

    Friend ReadOnly Property DragStrategy() As DragStrategyBase
        Get
            Return Me._dragStrategy
        End Get
    End Property

    Friend ReadOnly Property DragWindow() As Control
        Get
            Return Me._dragWindow
        End Get
    End Property

    Friend Property CurrentCursor() As CursorKind
        Get
            Return Me._currentCursor
        End Get
        Set(ByVal value As CursorKind)
            ' Setting the same kind again does nothing; amq runs only on a real change.
            If Me._currentCursor <> value Then
                Me._currentCursor = value
                Me.amq()
            End If
        End Set
    End Property

    Friend Property ValidCursor() As Cursor
        Get
            Return Me._validCursor
        End Get
        Set(ByVal value As Cursor)
            Me._validCursor = value
        End Set
    End Property

    Friend Property InvalidCursor() As Cursor
        Get
            Return Me._invalidCursor
        End Get
        Set(ByVal value As Cursor)
            Me._invalidCursor = value
        End Set
    End Property

End Class

#End Region

#Region "DragImageWindow"

Partial Friend Class DragImageWindow
    Inherits Control

    Private _grid As UltraGrid = Nothing

    Private _image As Bitmap = Nothing

    Friend Sub New(ByVal grid As UltraGrid)
        Me._grid = grid
        Me._image = Nothing

        ' ani is called after both fields are set, so it sees the grid and a Nothing image.
        Me.ani()
    End Sub

    ''' <summary>
    ''' Left empty so no background is erased; all drawing happens in OnPaint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' With an image, the image is drawn unscaled at the top-left corner and nothing else is
    ''' painted. Without one, only a sunken 3D border around the client rectangle is drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        If Not Me._image Is Nothing Then
            If Not Me._image Is Nothing Then
                pe.Graphics.DrawImageUnscaled(CType(Me._image, System.Drawing.Image), 0, 0)
            End If
            Return
        End If

        ControlPaint.DrawBorder3D(pe.Graphics, MyBase.ClientRectangle, Border3DStyle.Sunken, Border3DSide.All)
    End Sub

End Class

#End Region

#Region "DropTarget"

''' <summary>
''' Holds a possible drop location: a grid item (a column or group header), a group header with
''' a level, or a group-by box, together with a position. The Is properties classify the target
''' from which of these is set.
''' </summary>
Friend Class DropTarget
    Protected _dropLocation As DropPosition
    Protected _dropLevel As Integer
    Protected _dropLocationValue As DropPosition
    Protected _gridItem As GridItemBase = Nothing
    Protected _groupHeaderValue As GroupHeader = Nothing
    Protected _groupByBoxValue As GroupByBox = Nothing
    Protected _groupByBandValue As UltraGridBand = Nothing
    ''' <summary>
    ''' Stays -1 until an insert index is assigned through GroupBySortedColsInsertIndex.
    ''' </summary>
    Protected _groupBySortedColsIndex As Integer = -1

    Private _labelRect As Rectangle = Rectangle.Empty

    Friend Sub New()
        Me._gridItem = Nothing
        Me._dropLocation = DropPosition.Left
        Me._groupHeaderValue = Nothing
        ' -1 marks no level; only the group-and-level constructor sets a real one.
        Me._dropLevel = -1
        Me._groupByBoxValue = Nothing
        Me._groupByBandValue = Nothing
    End Sub


    Friend Sub New(ByVal gridItem As GridItemBase, ByVal dropLoccation As DropPosition)
        Me._gridItem = gridItem
        Me._dropLocation = dropLoccation
        Me._groupHeaderValue = Nothing
        Me._dropLevel = -1
    End Sub


    Friend Sub New(ByVal dropLocation As DropPosition, ByVal group As UltraGridGroup, ByVal level As Integer)
        Me._gridItem = Nothing
        Me._dropLocation = dropLocation
        ' A Nothing group leaves the stored header Nothing, so GroupHeader then falls back on
        ' the grid item, which is also Nothing here.
        Me._groupHeaderValue = If(group IsNot Nothing, group.Header, Nothing)
        Me._dropLevel = level

    End Sub

    Friend Sub New(ByVal groupByBox As GroupByBox)
        Me._gridItem = Nothing

        ' Only this constructor sets the group-by box; every other constructor leaves it
        ' Nothing.
        Me._groupByBoxValue = groupByBox
        Me._groupHeaderValue = Nothing
        Me._dropLevel = -1
    End Sub

#Region "Properties"

    Friend ReadOnly Property GroupByBox() As GroupByBox
        Get
            Return Me._groupByBoxValue
        End Get
    End Property

    Friend Property GridItem() As GridItemBase
        Get
            Return Me._gridItem
        End Get
        Set(ByVal Value As GridItemBase)
            Me._gridItem = Value
        End Set
    End Property

    Friend Property Level() As Integer
        Get
            Return Me._dropLevel
        End Get
        Set(ByVal Value As Integer)
            Me._dropLevel = Value
        End Set
    End Property

    Friend Property GroupByBand() As UltraGridBand
        Get
            Return Me._groupByBandValue
        End Get
        Set(ByVal Value As UltraGridBand)
            Me._groupByBandValue = Value
        End Set
    End Property

    Friend Property GroupBySortedColsInsertIndex() As Integer
        Get
            Return Me._groupBySortedColsIndex
        End Get
        Set(ByVal Value As Integer)
            Me._groupBySortedColsIndex = Value
        End Set
    End Property

    Friend ReadOnly Property ColumnHeader() As ColumnHeader
        Get
            If Me.IsDropTargetColumn Then
                Return CType(Me._gridItem, ColumnHeader)
            End If

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Resolution order: the grid item itself when it is a group header, then an explicitly
    ''' stored header, then the header of a column item's group. For example, a target built
    ''' from a column with no stored header returns that column's Group.Header.
    ''' </summary>
    Friend Property GroupHeader() As GroupHeader
        Get
            If Me.IsDropTargetGroup Then
                Return CType(Me._gridItem, GroupHeader)
            End If

            If Not Me._groupHeaderValue Is Nothing Then
                Return Me._groupHeaderValue
            End If

            If Me.IsDropTargetColumn Then
                Return Me.ColumnHeader.Column.Group.Header
            End If

            Return Nothing
        End Get
        Set(ByVal Value As GroupHeader)
            Me._groupHeaderValue = Value
        End Set
    End Property


    Friend Property DropLocation() As DropPosition
        Get
            Return Me._dropLocation
        End Get
        Set(ByVal Value As DropPosition)
            Me._dropLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' True only for a column target in a card-view band whose _labelRect does not intersect
    ''' the group-by box element's Rect. A layout without a group-by box, or a box without a UI
    ''' element, counts as no overlap.
    ''' </summary>
    Friend ReadOnly Property IsDropTargetCardLabel() As Boolean
        Get
            If Not Me.IsDropTargetColumn OrElse Me.ColumnHeader Is Nothing Then
                Return False
            End If

            ' Only a band in card view has card labels
            '
            If Me.ColumnHeader.Column.Band.CardView Then

                Dim groupByBox As GroupByBox
                groupByBox = If(Me.ColumnHeader.Column.Band.Layout.HasGroupByBox, Me.ColumnHeader.Column.Band.Layout.GroupByBox, Nothing)
                If Not groupByBox Is Nothing Then
                    Dim groupByBoxElement As UIElement = groupByBox.UIElement
                    If Not groupByBoxElement Is Nothing Then
                        If groupByBoxElement.Rect.IntersectsWith(Me._labelRect) Then
                            Return False
                        End If
                    End If
                End If

                Return True
            End If

            Return False
        End Get
    End Property


    ''' <summary>
    ''' Classification reads the item's SelectChangeType, so any item in the Column category
    ''' counts as a column target, and ColumnHeader then casts it.
    ''' </summary>
    Friend ReadOnly Property IsDropTargetColumn() As Boolean
        Get
            If Not Me._gridItem Is Nothing AndAlso Me._gridItem.SelectChangeType = SelectChangeCategory.Column Then
                Return True
            End If

            Return False
        End Get
    End Property

    Friend ReadOnly Property IsDropTargetGroup() As Boolean
        Get
            If Not Me._gridItem Is Nothing AndAlso SelectChangeCategory.Group = Me._gridItem.SelectChangeType Then
                Return True
            End If

            Return False
        End Get
    End Property

    Friend ReadOnly Property IsDropTargetGroupByBandLabel() As Boolean
        Get
            ' Any non-Nothing band set through GroupByBand makes this True.
            Return Not (Nothing Is Me.GroupByBand)
        End Get
    End Property


    Friend ReadOnly Property IsDropTargetEmptyLevel() As Boolean
        Get
            ' True whenever no grid item is set, which includes targets made for a group-by
            ' box.
            Return Nothing Is Me._gridItem
        End Get
    End Property

#End Region

End Class

#End Region

#Region "DragStrategy"

Partial Friend MustInherit Class DragStrategyBase

    ''' <summary>
    ''' The same -1 that BuildGroupOrder and CompleteDrop test for when no insert position was
    ''' found.
    ''' </summary>
    Friend Const NoIndex As Integer = -1

    ''' <summary>
    ''' Set to True by BeginDrag; until then CompleteDrop does nothing and returns False.
    ''' </summary>
    Protected _isDragArmed As Boolean

    Friend MustOverride Function BeginDrag(ByVal header As HeaderBase) As Boolean
    Friend MustOverride Function DragOverHelper(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
    Friend MustOverride Function CompleteDrop(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
    Friend MustOverride Function CollectSelectedGroups(ByVal header As HeaderBase) As Boolean
    Protected MustOverride Function IsGroupItem(ByVal item As GridItemBase) As Boolean

    Protected _grid As UltraGrid = Nothing
    Protected _band As UltraGridBand = Nothing
    Protected _selected As Selected = Nothing
    Protected _targetColRegion As ColScrollRegion = Nothing
    Protected _selectedGroupHeaders As ArrayList = Nothing

    Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected)
        Me._band = band
        Me._grid = grid
        Me._selected = selected
        ' Created here, so the list is never Nothing; CollectSelectedGroups clears and refills
        ' it at the start of each drag.
        Me._selectedGroupHeaders = New ArrayList
    End Sub

End Class

#Region "GroupByButtonDragStrategy"

Partial Friend Class GroupByButtonDragStrategy
    Inherits DragStrategyBase

    Private _isDraggingGroupByButton As Boolean = False

    Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected, ByVal isDraggingGroupByButton As Boolean)
        MyBase.New(band, grid, selected)
        Me._isDraggingGroupByButton = isDraggingGroupByButton
    End Sub

    Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected)
        MyBase.New(band, grid, selected)
    End Sub

    Friend ReadOnly Property IsDraggingGroupByButton() As Boolean
        Get
            ' Only the four-argument constructor can make this True; the three-argument one
            ' leaves it False.
            Return Me._isDraggingGroupByButton
        End Get
    End Property

End Class

#End Region

#Region "GroupMoveDragStrategy"

''' <summary>
''' Moves group headers within one band. BeginDrag records the dragged groups and the column
''' region, DragOverHelper tests a trial order on each move, and CompleteDrop applies the new
''' order between the before and after position-changed events.
''' </summary>
Friend Class GroupMoveDragStrategy
    Inherits DragStrategyBase

    Friend Sub New(ByVal band As UltraGridBand, ByVal grid As UltraGrid, ByVal selected As Selected)
        MyBase.New(band, grid, selected)
    End Sub

    Friend Overrides Function BeginDrag(ByVal header As HeaderBase) As Boolean
        Dim allowMove As Boolean = True

        ' If moving groups is disabled, don't drag a ghost image.
        Dim groupMoving As AllowGroupMoving = Me._band.AllowGroupMovingResolved
        ' A disallowed move is refused only outside design mode; in the designer, groups can
        ' be dragged even when the band disallows it.
        If AllowGroupMoving.NotAllowed = groupMoving AndAlso Not Me._band.Layout.Grid.DesignMode Then
            allowMove = False
        End If

        If allowMove Then
            Me.CollectSelectedGroups(header)
        End If

        ' Get a reference to the col scroll region the drag is initiated on. And then reuse
        ' it in subsequent mouse moves.
        Dim ptMouse As Point = CType(Me._grid, Control).PointToClient(Cursor.Position)
        ' The column region under the mouse at drag start, found from the X coordinate in grid
        ' client coordinates, is kept for the rest of the drag.
        Dim cols As ColScrollRegionsCollection = Me._grid.DisplayLayout.bmp(False)
        Me._targetColRegion = cols.xz(ptMouse.X)

        ' The strategy is armed even when moving is not allowed; the caller learns that answer
        ' from the return value.
        Me._isDragArmed = True

        Return allowMove
    End Function

    Friend Overrides Function DragOverHelper(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
        ' We don't support dragging of multiple groups at a time.
        '
        If Me.aok() > 1 Then
            ' When aok returns more than 1, the method returns True here without examining the
            ' drop target.
            Return True
        End If

        Dim gh As GroupHeader = Nothing

        ' Only column and group header targets are accepted; any other target, or one whose
        ' group header resolves to Nothing, returns False.
        If dropTargetInfo.IsDropTargetColumn Then
            gh = dropTargetInfo.GroupHeader
        ElseIf dropTargetInfo.IsDropTargetGroup Then
            gh = dropTargetInfo.GroupHeader
        Else
            Return False
        End If

        If gh Is Nothing Then
            Return False
        End If

        Me.__n8fe97b4cca995b7fa86bb6f0(dropTargetInfo, targetPt, dragWindowRect)

        Dim ptInsertIndex As Integer = -1

        ' A trial order is built, passed to aoj together with the dragged headers, and then
        ' cleared by RestoreGroups.
        Dim groups As ArrayList = Me.BuildGroupOrder(dropTargetInfo.GroupHeader, dropTargetInfo.DropLocation, ptInsertIndex)

        If groups Is Nothing Then
            Return False
        End If

        Dim fDragBeyond As Boolean = Me.aoj(groups, Me._selectedGroupHeaders)

        Me.RestoreGroups(groups, Nothing)

        ' The position is reported as valid when aoj returns False.
        Return Not fDragBeyond
    End Function

    Friend Overrides Function CompleteDrop(ByVal targetPt As Point, ByVal dropTargetInfo As DropTarget, ByVal dragWindowRect As Rectangle) As Boolean
        If Not Me._isDragArmed Then
            Return False
        End If

        ' Only a drop on a group header does any work; any other target, or none, falls
        ' through and still returns True.
        Dim gi As GridItemBase = dropTargetInfo.GridItem
        If Not gi Is Nothing Then

            Dim sct As SelectChangeCategory = gi.SelectChangeType

            If SelectChangeCategory.Group = sct Then
                Dim group As GroupHeader = TryCast(gi, GroupHeader)

                If Not group Is Nothing Then

                    Me.__n8fe97b4cca995b7fa86bb6f0(dropTargetInfo, targetPt, dragWindowRect)

                    ' get the insertion index first
                    Dim ptInsertIndex As Integer = -1

                    Dim groups As ArrayList = Me.BuildGroupOrder(dropTargetInfo.GroupHeader, dropTargetInfo.DropLocation, ptInsertIndex)

                    ' create the collection of groups to insert
                    Dim groupsToInsert As GroupsCollection = Me.BuildGroupsCollection(groups, group)

                    ' If the order or the collection cannot be built, or the target is not
                    ' found in the order, both are released and the drop is refused.
                    If groups Is Nothing OrElse groupsToInsert Is Nothing OrElse -1 = ptInsertIndex Then
                        Me.RestoreGroups(groups, groupsToInsert)

                        Return False
                    End If

                    Dim bega As New BeforeGroupPosChangedEventArgs(PosChanged.Moved, DragStrategyBase.aoh(CType(CType(groupsToInsert, SubObjectsCollectionBase).All, Object())))
                    Me._grid.FireBeforeGroupPosChanged(bega)

                    ' Pairs with the aol(True) made in BuildGroupsCollection. It runs before
                    ' Cancel is checked, so it runs whether or not the event was cancelled.
                    Me.aol(False)

                    If bega.Cancel Then
                        Me.RestoreGroups(groups, groupsToInsert)
                        Return False
                    End If

                    ' ki is called on the band with the new order only once the before event
                    ' has not been cancelled.
                    Me._band.ki(groups)

                    ' The user could have disposed some of the groups in the event,
                    ' so work on a copy of the collection.
                    '
                    Dim newGroupsCollection As New GroupsCollection(Me._band)
                    Dim ii As Integer

                    Try
                        ' The loop stops at the first exception from axj, so the copy may hold
                        ' fewer groups than groupsToInsert.
                        For ii = 0 To groupsToInsert.Count - 1
                            newGroupsCollection.Add(groupsToInsert(ii).axj())
                        Next ii
                    Catch exc As System.Exception
                        ' Ignore exceptions from groups that are no longer accessible.
                    End Try

                    ' The after event gets the array built from the copied collection when aoh
                    ' returns one for it, and otherwise the array built from the original
                    ' groupsToInsert.
                    Dim aefa As New AfterGroupPosChangedEventArgs(PosChanged.Moved, If(DragStrategyBase.aoh(CType(CType(newGroupsCollection, SubObjectsCollectionBase).All, Object())) IsNot Nothing, DragStrategyBase.aoh(CType(CType(newGroupsCollection, SubObjectsCollectionBase).All, Object())), DragStrategyBase.aoh(CType(CType(groupsToInsert, SubObjectsCollectionBase).All, Object()))))
                    Me._grid.FireAfterGroupPosChanged(aefa)

                    ' The trial list and both temporary collections are released only after
                    ' the after event has fired.
                    Me.RestoreGroups(groups, groupsToInsert)

                    If Not newGroupsCollection Is Nothing Then
                        newGroupsCollection.bgb()
                    End If

                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Gathers every selected group header of the band, in OrderedHeaders order. When none are
    ''' selected, the dragged header is used alone; if that header is not a group header, the
    ''' list stays empty and the method returns False.
    ''' </summary>
    Friend Overrides Function CollectSelectedGroups(ByVal header As HeaderBase) As Boolean
        Me._selectedGroupHeaders.Clear()

        Dim headers As HeadersCollection = Me._band.OrderedHeaders

        If Not headers Is Nothing Then
            Dim c As Integer = 0
            While c < headers.Count
                Dim item As HeaderBase = headers(c)

                If item.IsGroup Then
                    Dim groupHeader As GroupHeader = TryCast(item, GroupHeader)

                    If Not groupHeader Is Nothing AndAlso groupHeader.Selected Then
                        Me._selectedGroupHeaders.Add(groupHeader)
                    End If
                End If

                c += 1
            End While
        End If

        If Me._selectedGroupHeaders.Count = 0 Then
            Dim draggedHeader As GroupHeader = TryCast(header, GroupHeader)

            If draggedHeader Is Nothing Then
                Return False
            End If

            Me._selectedGroupHeaders.Add(draggedHeader)
        End If

        Return True
    End Function

    Protected Overrides Function IsGroupItem(ByVal item As GridItemBase) As Boolean
        ' The same test DropTarget.IsDropTargetGroup uses: non-Nothing and in the Group
        ' SelectChangeType category.
        Return Not item Is Nothing AndAlso SelectChangeCategory.Group = item.SelectChangeType
    End Function

#Region "Misc"

    ''' <summary>
    ''' Builds the order the band's groups would have after the drop: the dragged headers are
    ''' taken out of the list il returns and reinserted as one block before or after the target.
    ''' For example, with order A, B, C, D, B dragged and a drop to the right of D: removing B
    ''' gives A, C, D. D is at 2, Right makes that 3, and inserting B gives A, C, D, B with
    ''' ptInsertIndex 3.
    ''' </summary>
    Friend Function BuildGroupOrder(ByVal groupToInsertAt As GroupHeader, ByVal dropLocation As DropPosition, ByRef ptInsertIndex As Integer) As ArrayList
        Dim groups As ArrayList = Me._band.il()

        If Not groups Is Nothing Then
            ' remove the selected groups from the array
            Dim ui As Integer = 0

            While ui < Me._selectedGroupHeaders.Count
                Try
                    ' ArrayList.Remove ignores items that are not in the list, and any
                    ' exception here is swallowed.
                    groups.Remove(Me._selectedGroupHeaders(ui))
                Catch

                End Try
                ui += 1
            End While

            Dim iGroupToInsertPos As Integer = -1

            ' now find the position of the group we are dropping on to
            Dim uiGroupPos As Integer = 0

            Dim i As Integer = 0
            Do While i < groups.Count

                If groups(i) Is groupToInsertAt Then
                    iGroupToInsertPos = uiGroupPos
                    Exit Do
                End If
                i += 1
                uiGroupPos += 1
            Loop

            ' The target was not found, for instance because it is one of the dragged headers
            ' and was just removed. The list is then cleared, Nothing is returned, and
            ' ptInsertIndex is left unchanged.
            If -1 = iGroupToInsertPos Then
                ' return all the elements back to the array
                ui = 0
                While ui < Me._selectedGroupHeaders.Count
                    groups.Add(Me._selectedGroupHeaders(ui))
                    ui += 1
                End While

                Me.RestoreGroups(groups, Nothing)
                Return Nothing
            End If

            If DropPosition.Right = dropLocation Then
                iGroupToInsertPos += 1
            End If

            Dim insertPos As Integer = iGroupToInsertPos

            i = 0
            While i < Me._selectedGroupHeaders.Count
                ' Inserting at an advancing position keeps the dragged headers in their
                ' collected order.
                groups.Insert(insertPos, Me._selectedGroupHeaders(i))
                insertPos += 1
                i += 1
            End While

            ' The reported index is where the first dragged header landed in the new order.
            ptInsertIndex = iGroupToInsertPos
        End If

        Return groups
    End Function


    ''' <summary>
    ''' Builds a new GroupsCollection for the band from each dragged header's group, taken
    ''' through axi and given the VisiblePos that aoi computes for that header against the trial
    ''' order. It returns Nothing only when there is no order.
    ''' </summary>
    Friend Function BuildGroupsCollection(ByVal groups As ArrayList, ByVal groupToBeExcluded As GroupHeader) As GroupsCollection
        If groups Is Nothing Then
            Return Nothing
        End If

        Dim tempColl As New GroupsCollection(Me._band)

        If Not tempColl Is Nothing Then

            Dim group As UltraGridGroup = Nothing

            ' Runs once, before any group is processed; CompleteDrop makes the matching
            ' aol(False) call.
            Me.aol(True)

            Dim i As Integer = 0
            While i < Me._selectedGroupHeaders.Count

                Dim gp As New GroupPosition()

                Dim group1 As GroupHeader = TryCast(Me._selectedGroupHeaders(i), GroupHeader)

                If Not group1 Is Nothing Then

                    Dim ugg As UltraGridGroup = group1.Group

                    group = ugg.axi(PosChanged.Moved, False)

                    ' store the visible pos of the dragged group that will be used to insert
                    ' the group at this location
                    gp.VisiblePos = CShort(Me.aoi(group1, groups))

                    If Not group Is Nothing Then
                        group.aya(gp)
                        tempColl.Add(group)
                    End If
                    group = Nothing

                End If

                i += 1
            End While

        End If

        Return tempColl
    End Function


    ''' <summary>
    ''' Releases a trial order and a temporary collection: the list is only cleared and bgb is
    ''' called on the collection; either argument may be Nothing.
    ''' </summary>
    Friend Sub RestoreGroups(ByVal groups As ArrayList, ByVal gc As GroupsCollection)
        If Not groups Is Nothing Then
            groups.Clear()
        End If

        If Not gc Is Nothing Then
            gc.bgb()
        End If
    End Sub

#End Region

End Class

#End Region

#End Region

#Region "DropIndicatorWindow"

''' <summary>
''' Used to display the indicator
''' </summary>
Partial Friend Class DropIndicatorWindow
    Inherits Control

#Region "Constants"

    Private Const TriangleWidth As Integer = 9
    Private Const TriangleHeight As Integer = 9
    Private Const MouseOffsetX As Integer = 3
    Private Const MouseOffsetY As Integer = 3
    Private Const ArrowOffset As Integer = 12

#End Region

#Region "Member Variables"

    Private _grid As UltraGrid = Nothing
    Private _image As Bitmap = Nothing
    Private _isSingleArrow As Boolean = False
    Private _isPointingDown As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The host window is set up first, at zero size and hidden; the size set here then
    ''' replaces that, so the indicator starts as a hidden 30 by 50 window at the host's origin.
    ''' </summary>
    Friend Sub New(ByVal grid As UltraGrid)
        Me._grid = grid
        Me._image = Nothing
        Me._isSingleArrow = False
        Me.EnsureHostWindow()
        MyBase.Width = 30
        MyBase.Height = 50
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Does its setup only once and returns at once when the control already has a handle.
    ''' Otherwise the window becomes a double-buffered, non-selectable child of the grid's form,
    ''' or of the grid's topmost parent when no form is found, and is placed above its siblings
    ''' and hidden.
    ''' </summary>
    Protected Function EnsureHostWindow() As Boolean
        If MyBase.Created Then
            Return True
        End If

        MyBase.SetStyle(ControlStyles.DoubleBuffer, True)
        MyBase.SetStyle(ControlStyles.Selectable, False)
        MyBase.SetStyle(ControlStyles.StandardClick, False)
        Me.BackColor = System.Drawing.SystemColors.WindowFrame

        Dim f As Control = Nothing

        Try
            ' wrap the call in a try catch block to trap any possible errors
            f = CType(Me._grid, Control).FindForm()
        Catch
        End Try

        ' When FindForm fails or finds nothing, the code walks up Parent from the grid; if the
        ' grid has no parent, the indicator is added to the grid itself.
        If f Is Nothing Then
            f = Me._grid

            Try
                While Not f.Parent Is Nothing
                    f = f.Parent
                End While
            Catch
            End Try

        End If

        f.Controls.Add(Me)

        MyBase.SetBounds(0, 0, 0, 0)
        ' The handle is created while the bounds are empty, and the window is hidden only
        ' after BringToFront, so it is already at the top of the z-order when first shown.
        MyBase.CreateControl()
        MyBase.BringToFront()
        MyBase.Visible = False

        Return True
    End Function


    ''' <summary>
    ''' Resets the stored image and the single-arrow flag; the window's visibility and position
    ''' are left as they are.
    ''' </summary>
    Friend Function ClearImage() As Boolean
        Me._image = Nothing
        Me._isSingleArrow = False
        Return True
    End Function


    ''' <summary>
    ''' Moves the window first and shows it afterwards, so it never appears at its old location.
    ''' </summary>
    Private Function ShowAt(ByVal ptDropHerePos As Point) As Boolean
        Me.Reposition(ptDropHerePos, True)
        MyBase.Visible = True
        MyBase.Update()
        Return True
    End Function

    Private Function MoveTo(ByVal ptDropHerePos As Point) As Boolean
        Return Me.Reposition(ptDropHerePos, True)
    End Function

    ''' <summary>
    ''' ptDropHerePos is in screen coordinates and is converted to the parent's client
    ''' coordinates; without a parent it is used unchanged. With invalidate set, the window
    ''' repaints at once instead of waiting for the next paint message.
    ''' </summary>
    Private Function Reposition(ByVal ptDropHerePos As Point, ByVal invalidate As Boolean) As Boolean
        Dim p As Point
        If Not MyBase.Parent Is Nothing Then
            p = MyBase.Parent.PointToClient(ptDropHerePos)
        Else
            p = ptDropHerePos
        End If

        MyBase.Location = p
        If invalidate Then
            MyBase.Invalidate()
            MyBase.Update()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Turns the arrow tip into the window's top-left corner before positioning: pointing down
    ''' moves it 12 left and 4 up, otherwise 4 left and 12 up. For example, a tip at (100, 50)
    ''' pointing down places the window at (88, 46). apx runs with the drag window rect before
    ''' the move; a hidden window is shown, while a visible one just moves.
    ''' </summary>
    Friend Function ShowIndicator(ByVal ptDropArrowPos As Point, ByVal dragWindowRect As Rectangle, ByVal fPointingDown As Boolean) As Boolean
        Dim ptDropHere As Point = ptDropArrowPos

        If (fPointingDown) Then
            ptDropHere.Y -= 4
            ptDropHere.X -= 12
        Else
            ptDropHere.Y -= 12
            ptDropHere.X -= 4
        End If

        Me.apx(dragWindowRect, fPointingDown)

        If MyBase.Visible Then
            Me.MoveTo(ptDropHere)
        Else
            Me.ShowAt(ptDropHere)
        End If
        Return True
    End Function

    Friend Sub SetImage(ByVal bmp As Bitmap, ByVal x As Int32, ByVal y As Int32)
        ' Only the bitmap is kept; GetImage returns it and ClearImage drops it.
        Me._image = bmp
    End Sub

    ''' <summary>
    ''' Empty so no background is erased; OnPaint fills every area it is asked to paint.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Fills the whole clip rectangle with solid red; the stored image is not drawn here.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
        Dim br As Brush

        br = System.Drawing.Brushes.Red

        If Not br Is Nothing Then
            pe.Graphics.FillRectangle(br, pe.ClipRectangle)
        End If
    End Sub

    Friend Function GetImage() As Bitmap
        Return Me._image
    End Function

#End Region

End Class

#End Region
