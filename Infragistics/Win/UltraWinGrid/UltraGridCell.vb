#Region "Imports"

Imports System.Windows.Forms
Imports Infragistics.Win
Imports System.ComponentModel
Imports System.Drawing
Imports System.Security.Permissions

#End Region ' Imports

''' <summary>
''' Represents an individual cell.
''' </summary>
''' <remarks>
''' <p class="body">
''' To move the UltraGrid to a specific cell using code, set the ActiveCell property of the UltraGrid to the 
''' cell you want to activate or use the <b>Activate</b> method of the cell. If you're just trying to make the 
''' cell visible in the viewable area of the UltraGrid you should use the <b>ScrollIntoView</b> method of the
''' <b>ScrollableRegion</b>. You can access the active scroll region by using the <b>ActiveRowScrollRegion</b>
''' or <b>ActiveColScrollRegion</b> of the UltraGrid. You scroll into view within all scroll regions by using
''' the <b>ScrollCellIntoView</b> method of the UltraGrid.
''' </p>
''' <p class="note">
''' <b>Note:</b> For more information on programmatic activation and selection of cells, see the help topic <seealso cref="UltraGrid.ActiveCell"/>.
''' </p>
''' </remarks>
Public NotInheritable Class UltraGridCell
    Inherits ActivateableGridItemBase
    Implements Infragistics.Shared.IKeyedSubObjectEx, Infragistics.Shared.IKeyedSubObject

#Region "private vars"

    ''' <summary>
    ''' The column this cell belongs to, fixed at construction. The cell's key, width, editor,
    ''' style and data type are all read through it, so one cell never moves between columns.
    ''' </summary>
    Private _column As UltraGridColumn
    ''' <summary>
    ''' Backing flag for IsInEditMode. BeginEditing and EnterEditModeCore set it once the editor
    ''' has really entered edit mode, and ExitEditModeCore clears it. Nothing here ties it to
    ''' the editor's own state, so code that writes it directly must keep the two in step.
    ''' </summary>
    Private _inEditMode As Boolean
    ''' <summary>
    ''' Stays Nothing until the Appearance getter first runs, so cells that never customise
    ''' their look carry no appearance object. HasAppearance reads this field directly so that
    ''' it does not create one.
    ''' </summary>
    Private _appearance As Infragistics.Win.Appearance = Nothing
    ''' <summary>
    ''' Becomes True through SetDataChanged when the attached editor reports a value change. It
    ''' goes back to False only when a failed commit restores the original value.
    ''' </summary>
    Private _dataChanged As Boolean = False
    ''' <summary>
    ''' The cell's own activation, which defaults to AllowEdit. It is never used alone:
    ''' ActivationResolved combines it with the row's activation for this column.
    ''' </summary>
    Private _activation As Infragistics.Win.UltraWinGrid.Activation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
    ''' <summary>
    ''' Default means the column's TabStop decides; True or False overrides the column for this
    ''' cell only (see IsTabStop).
    ''' </summary>
    Private _tabStop As DefaultableBoolean = DefaultableBoolean.Default
    ''' <summary>
    ''' Cache for OriginalValue on bound columns. Nothing means "not yet read", so a bound value
    ''' that really is Nothing is fetched again on every read.
    ''' </summary>
    Private _originalValue As Object = Nothing
    ''' <summary>
    ''' Text stored by SetDisplayText and returned by DisplayText. This class never computes it.
    ''' </summary>
    Private _displayText As String = Nothing
    ''' <summary>
    ''' The CellsCollection that owns this cell. Row is derived by casting it, so it must always
    ''' hold a CellsCollection.
    ''' </summary>
    Private _primaryCollection As Infragistics.Shared.KeyedSubObjectsCollectionBase = Nothing
    ''' <summary>
    ''' Value stored by SetPendingEditValue. It is only ever set while the cell is in edit mode.
    ''' </summary>
    Friend _pendingEditValue As Object = Nothing
    ''' <summary>
    ''' Index into the column's value list remembered for this cell; -1 means none.
    ''' TryResolveValueText reselects it when the cell text still matches the search.
    ''' </summary>
    Private _lastValueListIndex As Integer = -1
    ''' <summary>
    ''' Holds current and original values for unbound columns. It is created lazily by
    ''' UnboundData and dropped on dispose.
    ''' </summary>
    Private _unboundData As ValueTracker = Nothing
    ''' <summary>
    ''' The editor whose ValueChanged event is currently routed to OnEditorValueChanged. Keeping
    ''' it lets DetachEditor unhook exactly that editor even if the column's editor has changed
    ''' since.
    ''' </summary>
    Private _lastActiveEditor As EmbeddableEditorBase = Nothing
    ''' <summary>
    ''' Delegate cached by CellChangeEventHandler. AddHandler and RemoveHandler must be given
    ''' the same delegate instance, otherwise the unhook would miss.
    ''' </summary>
    Private _cellChangeEventHandler As System.EventHandler = Nothing
    ''' <summary>
    ''' Reset to False when edit mode is entered and set by OnEditorValueChanged.
    ''' CommitEditValue treats an unchanged editor as nothing to commit, even if the values
    ''' compare as different.
    ''' </summary>
    Private _editorValueChanged As Boolean = False
    ''' <summary>
    ''' True while CommitEditValue runs. The previous value is saved and restored, so nested
    ''' commits leave the flag as the outer call expects.
    ''' </summary>
    Private _inCommitEditValue As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard for ExitEditModeCore. It is set only around the editor's ExitEditMode
    ''' call, so a nested exit request coming from that call returns at once.
    ''' </summary>
    Private _inExitEditMode As Boolean = False

#End Region ' private vars

#Region "Construction"

    ''' <summary>
    ''' The row is not stored here; it is reached through the owning cells collection, so the
    ''' cell follows that collection's row.
    ''' </summary>
    Friend Sub New(ByVal cells As Infragistics.Win.UltraWinGrid.CellsCollection, ByVal column As UltraGridColumn)
        Me._column = column
        Me.PrimaryCollection = cells
    End Sub

#End Region ' Construction

#Region "Destruction"

    ''' <summary>
    ''' The handler is removed before the appearance is disposed, so this cell stops receiving
    ''' its change notifications. The unbound tracker is only released, not cleared.
    ''' </summary>
    Protected Overrides Sub OnDispose()

        If Not Me._appearance Is Nothing Then
            RemoveHandler Me._appearance.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            Me._appearance.Dispose()
            Me._appearance = Nothing
        End If

        Me._unboundData = Nothing

        MyBase.OnDispose()
    End Sub

#End Region ' Destruction

#Region "PrimaryCollection"

    ''' <summary>
    ''' Set by the constructor. It must be a CellsCollection because Row casts it to one on
    ''' every access.
    ''' </summary>
    Friend Property PrimaryCollection() As Infragistics.Shared.KeyedSubObjectsCollectionBase
        Get
            Return Me._primaryCollection
        End Get
        Set(ByVal Value As Infragistics.Shared.KeyedSubObjectsCollectionBase)
            Me._primaryCollection = Value
        End Set
    End Property

#End Region ' PrimaryCollection

#Region "Properties"

#Region "Public Properties"

    ''' <summary>
    ''' Resolved through the row, so a cell in a child band reports that band rather than the
    ''' column's band reference.
    ''' </summary>
    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get
            Return Me.Row.Band
        End Get
    End Property

#Region "Implemented Internal GridItemBase Properties"

#Region "PivotOnColScrollRegion / PivotOnColScrollRegion"

    ''' <summary>
    ''' The pivot for cell range selection is kept on row scroll regions. ExtendSelection reads
    ''' it from the active row scroll region for that reason.
    ''' </summary>
    Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Cells do not keep a pivot per column scroll region; only the row scroll region holds it.
    ''' </summary>
    Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region ' PivotOnColScrollRegion / PivotOnColScrollRegion

#End Region ' Implemented Internal GridItemBase Properties

#Region "IKeyedSubObject Members"

    ''' <summary>
    ''' Nothing needs updating when the collection removes this cell; its identity comes
    ''' entirely from the column.
    ''' </summary>
    Private Sub OnRemovedFromCollection(ByVal collection As Infragistics.Shared.KeyedSubObjectsCollectionBase) Implements Infragistics.Shared.IKeyedSubObject.OnRemovedFromCollection
        ' no-op
    End Sub
    ''' <summary>
    ''' Adding to a collection likewise needs no bookkeeping.
    ''' </summary>
    Private Sub OnAddedToCollection(ByVal collection As Infragistics.Shared.KeyedSubObjectsCollectionBase) Implements Infragistics.Shared.IKeyedSubObject.OnAddedToCollection
        ' no-op
    End Sub
    ''' <summary>
    ''' The cell's key is always its column's key, which is how a cells collection finds a cell
    ''' by column key. Setting it is rejected, since the key cannot differ from the column's.
    ''' </summary>
    Private Property Key() As String Implements Infragistics.Shared.IKeyedSubObject.Key
        Get
            Return Me._column.Key
        End Get
        Set(ByVal Value As String)
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_31"))
        End Set
    End Property

    ''' <summary>
    ''' Uses the column's own lowercase interned key, so lookups that ignore case match cell and
    ''' column the same way.
    ''' </summary>
    Private ReadOnly Property KeyLowercaseInterned() As String Implements Infragistics.Shared.IKeyedSubObjectEx.KeyLowercaseInterned
        Get
            Return CType(Me._column, Infragistics.Shared.IKeyedSubObjectEx).KeyLowercaseInterned
        End Get
    End Property

#End Region ' IKeyedSubObject Members

#Region "Appearance"
    ''' <summary>
    ''' Holds appearance elements that customize the display of the cell.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">When attributes of this object are not set their values are obtained from the containing object.</p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Appearance() As Infragistics.Win.Appearance
        Get
            ' Reading this property creates an appearance. After the first read HasAppearance
            ' returns True even if nothing was set on it.
            If Me._appearance Is Nothing Then
                Me._appearance = New Infragistics.Win.Appearance()
                AddHandler Me._appearance.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
            End If
            Return Me._appearance
        End Get
        Set(ByVal Value As Infragistics.Win.Appearance)
            ' Only a real change of object is handled. The handler moves from the old object
            ' to the new one, so the cell never listens to a stale appearance, and Nothing is
            ' accepted to drop the custom appearance.
            If Not Me._appearance Is Value Then
                If Not Me._appearance Is Nothing Then
                    RemoveHandler Me._appearance.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                End If
                Me._appearance = Value
                If Not Me._appearance Is Nothing Then
                    AddHandler Me._appearance.SubObjectPropChanged, MyBase.SubObjectPropChangeHandler
                End If
                Me.NotifyPropChange(PropertyIds.Appearance, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns whether the cell's Appearance property has been set.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">HasAppearance will return True if the cell's Appearance property has been set. Otherwise, it will return False and the cell's Appearance property 
    ''' will return the appearance as set by the containing object.</p>
    ''' </remarks>        
    Public ReadOnly Property HasAppearance() As Boolean
        Get
            ' Checks the field without creating an appearance, unlike the Appearance getter.
            Return Not Me._appearance Is Nothing
        End Get
    End Property
#End Region 'Appearance

#Region "DataChanged"

    ''' <summary>
    ''' Indicates if the value of the cell has been changed.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property DataChanged() As Boolean
        Get
            Return Me._dataChanged
        End Get
    End Property

#End Region ' DataChanged

#Region "DroppedDown"

    ''' <summary>
    ''' Gets or sets a value that determines if the active cell is in the dropped down drop-down state.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">
    ''' This property will return true when the cell is in edit mode and its editor is dropped down,
    ''' otherwise it will return false.
    ''' </p>
    ''' <p class="body">
    ''' Setting this property to True activates the cell and enters edit mode if necessary and then drops down
    ''' the editor if it supports a drop-down.
    ''' </p>
    ''' <p class="body">
    ''' Setting this property to False has the opposite effect. That is, it closes the drop-down.
    ''' </p>
    ''' </remarks>
    '''<seealso cref="UltraGridRow.DroppedDown"/>
    '''<seealso cref="UltraGrid.PerformAction"/>
    '''<seealso cref="CellsCollection.PerformAction"/>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property DroppedDown() As Boolean
        Get

            ' Both the cell and its column's editor must be in edit mode. A dropped-down
            ' editor that is editing some other cell therefore does not count for this one.
            If True = Me.IsInEditMode Then

                Dim editor As EmbeddableEditorBase = Me.Column.Editor
                Return Not editor Is Nothing AndAlso editor.SupportsDropDown AndAlso editor.IsInEditMode AndAlso editor.IsDroppedDown

            End If
            Return False
        End Get
        Set(ByVal Value As Boolean)

            ' Assigning the current state does nothing. Otherwise the cell is first made
            ' active and put into edit mode (not by mouse). If that is refused, the request is
            ' dropped silently, because a drop-down can only belong to the cell being edited.
            If Value <> Me.DroppedDown Then

                If Me IsNot Me.Layout.ActiveCell OrElse Not Me.IsInEditMode Then
                    ' Have the cell actually enter edit mode.
                    '
                    Me.TryActivateEdit(False, True)
                    If Me IsNot Me.Layout.ActiveCell OrElse Not Me.IsInEditMode Then
                        Return
                    End If
                End If

                If Value Then
                    Me.OpenDropDown()
                    Return
                End If

                Me.CloseDropDown()

            End If
        End Set
    End Property

    ''' <summary>
    ''' Requires the resolved activation to be exactly AllowEdit and the column not read-only.
    ''' For example, a row that forces any other activation for this column makes every cell in
    ''' it unmodifiable, whatever the cell's own setting.
    ''' </summary>
    Friend ReadOnly Property CanBeModified() As Boolean
        Get

            If Infragistics.Win.UltraWinGrid.Activation.AllowEdit <> Me.ActivationResolved Then
                Return False
            End If

            Return Not Me.Column.IsReadOnly
        End Get
    End Property

#End Region ' DroppedDown

#End Region ' Public Properties

#End Region ' Properties

#Region "Methods"

#Region "Public"

#Region "ResolveAppearance"

    ''' <summary>
    ''' Resolves the appearance of the cell.
    ''' </summary>
    Public Sub ResolveAppearance(ByRef appData As AppearanceData)
        ' Requests every render and cursor property.
        Me.ResolveAppearance(appData, AppearancePropFlags.AllRenderAndCursor)
    End Sub

    ''' <summary>
    ''' Resolves the requested appearance properties of the cell.
    ''' </summary>
    Public Sub ResolveAppearance(ByRef appData As AppearanceData, ByVal requestedProps As AppearancePropFlags)
        ' The row resolves the cell's layered appearance first. The layout then supplies its
        ' defaults for the same request, passing system colours as the final fallback, so cell
        ' and row settings come before the built-in look.
        Me.Row.ResolveCellAppearance(Me._column, appData, requestedProps)
        Dim request As New AppearanceRequest(GetType(UltraGridCell), requestedProps)
        Me.Layout.ResolveDefaultAppearance(appData, request, SystemColors.Control, SystemColors.WindowFrame, SystemColors.WindowText, False)
    End Sub

#End Region ' ResolveAppearance

#Region "CancelUpdate"

    ''' <summary>
    ''' Cancels an active edit operation and returns focus to the UltraGrid.
    ''' </summary>
    ''' <remarks>
    ''' <p class="note">
    ''' <b>Note:</b> The CancelUpdate method cancels the data entry operation without restoring the original value of the cell. 
    ''' If you want to cancel the data entry operation and restore the original value of the cell, you must first set the Value property of the 
    ''' corresponding editor to the cell's OriginalValue before calling the CancelUpdate method.
    ''' </p>
    ''' </remarks>
    ''' <example>
    ''' <p class="body">To cancel an active edit operation and restore the original value of the cell, you must first set the <b>Value</b> property of the 
    ''' corresponding editor to the cell's <b>OriginalValue</b> before calling the <b>CancelUpdate</b> method. This is demonstrated in the example below.
    ''' </p>
    ''' <p class="body">
    ''' <b>VB.Net Code</b>
    ''' </p>
    ''' <code>
    ''' Ultragrid1.ActiveCell.EditorResolved.Value = Ultragrid1.ActiveCell.OriginalValue
    ''' Ultragrid.ActiveCell.CancelUpdate()
    ''' </code>
    ''' <p class="body">
    ''' <b>C# Code</b>
    ''' </p>
    ''' <code>
    ''' Ultragrid1.ActiveCell.EditorResolved.Value = Ultragrid1.ActiveCell.OriginalValue;
    ''' Ultragrid.ActiveCell.CancelUpdate();
    ''' </code>
    ''' </example>
    Public Sub CancelUpdate()

        ' A grid of another type cannot raise the cancel events, so the operation is refused
        ' with an exception instead of running partway.
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_39"))
        End If

        Dim e As New Infragistics.Win.UltraWinGrid.CancelableCellEventArgs(Me)

        ' raise the BeforeCellCancelUpdate event.
        grid.RaiseGridEvent(GridEventIds.BeforeCellCancelUpdate, e)

        ' A handler of the before event can veto the cancel; edit mode is then left untouched.
        If e.Cancel Then
            Return
        End If

        ' Passing True makes the editor exit without applying its edited value. Per the
        ' remarks above, the value shown is not restored to OriginalValue. The after event
        ' below is raised whatever this call returns.
        Me.TryExitEditMode(True)

        ' In drop down list style columns, move the focus back to the grid itself
        ' after canceling the edit operation.
        '
        If Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList = Me.Column.StyleResolved Then
            ' For drop-down list columns, focus goes back to the grid itself. The UI
            ' permission is asserted only when the grid type has the same public key as this
            ' library, and any failure to focus is ignored so the cancel still completes.
            Try
                ' Only assert if there's no full trust
                Dim permission As System.Security.Permissions.UIPermission = Nothing
                If Infragistics.Shared.DisposableObject.HasSamePublicKey(Me.Layout.Grid.GetType()) Then
                    permission = New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                    permission.Assert()
                End If

                Me.Layout.Grid.Focus()
            Catch
                ' Really don't care about the exceptions here.
            End Try
        End If

        ' The after event is raised only when the before event was not cancelled.
        Dim ev As CellEventArgs = New CellEventArgs(Me)
        ' raise the AfterCellCancelUpdate event.
        grid.RaiseGridEvent(GridEventIds.AfterCellCancelUpdate, ev)
    End Sub

#End Region ' CancelUpdate

#Region "Refresh"

    ''' <summary>
    ''' Refreshes the cell specified and repaints it.
    ''' </summary>
    ''' <seealso cref="Selected"/>
    Public Sub Refresh()

        ' Invalidates and repaints just this cell through the base class.
        Me.RefreshCell()

    End Sub

#End Region ' Refresh

#Region "GetText(MaskMode)"

    ''' <summary>
    ''' Retrieves text in the cell based on the specified mask mode and takes the prompt character into account.
    ''' </summary>
    ''' <param name="maskMode"></param>
    ''' <returns></returns>
    Public Function GetText(ByVal maskMode As Infragistics.Win.UltraWinMaskedEdit.MaskMode) As String

        ' Uses Text, so while editing the mask mode is applied to the text currently in the
        ' editor, not to the stored value.
        Return Me.Column.GetText(Me.Text, maskMode)

    End Function

#End Region ' GetText(MaskMode)

#Region "Activate"

    ''' <summary>
    ''' Activates the cell. Returns True if the cell could not be activated.
    ''' </summary>
    Public Function Activate() As Boolean
        ' The return value is inverted: True means the cell could not be activated. Every exit
        ' path below that returns True leaves the previous active item in place or only partly
        ' changed.
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_37"))
        End If

        ' Already active, which counts as success with no events.
        If Me.Layout.ActiveCell Is Me Then
            Return False
        End If

        ' Disabled cells can never become active.
        If Me.IsDisabled Then
            Return True
        End If

        ' The previous row is kept so it can be updated after the switch when UpdateMode is
        ' OnCellChange.
        Dim previousActiveRow As UltraGridRow = Me.Layout.Grid.ActiveRow
        ' The row must be activated before the cell. If the row change is refused (the active
        ' row stays different), the cell is not activated. After a successful row change any
        ' active cell is cleared, since it belongs to the old row.
        If Me.Row IsNot Me.Layout.Grid.ActiveRow Then
            Me.Layout.Grid.SetActiveRow(Me.Row, False)
            If Me.Layout.Grid.ActiveRow IsNot Me.Row Then
                Return True
            End If
            grid.ActiveCell = Nothing
        End If

        ' ExitEditMode returns True when the current cell stays in edit mode (its editor
        ' refused to exit, for example over invalid input). Activation stops there so the edit
        ' is not lost.
        If Me.Layout.ActiveCell IsNot Nothing AndAlso Me.Layout.ActiveCell.ExitEditMode() Then
            Return True
        End If

        grid.ActiveCell = Nothing

        ' If the layout no longer has a grid after the events raised above, activation is
        ' abandoned.
        If Me.Layout.Grid Is Nothing Then
            Return True
        End If

        ' Clearing the active cell can be refused. A cell that is still active means this cell
        ' cannot take its place.
        If Me.Layout.ActiveCell IsNot Nothing Then
            Return True
        End If

        If Me.Layout.Grid Is Nothing Then
            Return True
        End If

        ' In OnCellChange mode, moving to another cell writes the previous row's changes. The
        ' add row is skipped and is left for its own commit logic.
        If UpdateMode.OnCellChange = grid.UpdateMode AndAlso previousActiveRow IsNot Nothing AndAlso Not previousActiveRow.IsAddRow Then
            previousActiveRow.Update()
        End If

        ' Setting ActiveCell can also be refused, so the result is checked rather than
        ' assumed.
        grid.ActiveCell = Me
        If grid.ActiveCell IsNot Me Then
            Return True
        End If

        ' The row and column are scrolled into the active regions so the newly active cell is
        ' visible.
        Me.Layout.Grid.ActiveRowScrollRegion.ScrollRowIntoView(Me.Row)
        Me.Layout.Grid.ActiveColScrollRegion.ScrollColIntoView(Me._column)

        ' Child elements are marked dirty so the cell's display is rebuilt with its active
        ' appearance. Without a UI element (for example, when scrolled out) there is nothing
        ' to rebuild.
        Dim element As UIElement = Me.GetUIElement()
        If element IsNot Nothing Then
            element.DirtyChildElements(True)
        End If

        Return False
    End Function

#End Region ' Activate

#End Region ' Public

#Region "Private/Internal"

#Region "InternalEnterDropDown"

    ''' <summary>
    ''' closeUp False drops the editor down and True closes it. Every guard returns silently:
    ''' the grid must be an UltraGrid, the cell must be modifiable and be the layout's cell in
    ''' edit mode, and the column editor must be in edit mode on exactly this cell's embeddable
    ''' element. Only then is the editor told to open or close, and only if it supports
    ''' drop-downs.
    ''' </summary>
    Friend Sub SetDropDownState(ByVal closeUp As Boolean)
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        If Not Me.CanBeModified Then
            Return
        End If

        Dim cellInEditMode As UltraGridCell = Me.Layout.CellInEditMode
        If cellInEditMode Is Nothing Then
            Return
        End If

        If Me IsNot cellInEditMode Then
            Return
        End If

        Dim col As UltraGridColumn = Me.Column
        Dim cellElement As CellUIElement = CType(Me.GetUIElement(), CellUIElement)
        If cellElement Is Nothing Then
            Return
        End If

        Dim embeddableElement As EmbeddableUIElementBase = cellElement.GetEmbeddableChild()
        Dim editor As EmbeddableEditorBase = col.Editor
        If editor Is Nothing Then
            Return
        End If

        If Not editor.IsInEditMode Then
            Return
        End If

        ' The same editor object serves every cell of the column, so it must be both the
        ' editor of this cell's element and currently editing that element. Otherwise the
        ' drop-down would open for another cell.
        If editor IsNot embeddableElement.Editor Then
            Return
        End If

        If editor.ElementBeingEdited IsNot embeddableElement Then
            Return
        End If

        If editor.SupportsDropDown Then
            If Not closeUp Then
                editor.DropDown()
                Return
            End If
            editor.CloseUp()
        End If
    End Sub

    ''' <summary>
    ''' Does not enter edit mode itself; SetDropDownState ignores the call unless this cell is
    ''' already being edited.
    ''' </summary>
    Friend Sub OpenDropDown()
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        If Me.CanBeModified Then
            Me.SetDropDownState(False)
        End If
    End Sub

    ''' <summary>
    ''' Same preconditions as OpenDropDown, with the close-up direction.
    ''' </summary>
    Friend Sub CloseDropDown()
        Dim grid As UltraGrid = TryCast(Me.Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        If Me.CanBeModified Then
            Me.SetDropDownState(True)
        End If
    End Sub

    ''' <summary>
    ''' Decides the direction from DroppedDown, which is False whenever the cell is not in edit
    ''' mode. On a cell not being edited this therefore attempts an open, which SetDropDownState
    ''' then ignores.
    ''' </summary>
    Friend Sub ToggleDropDown()
        If Me.CanBeModified Then
            If Me.DroppedDown Then
                Me.CloseDropDown()
                Return
            End If
            Me.OpenDropDown()
        End If
    End Sub

#End Region ' InternalEnterDropDown

#Region "InternalOnButtonPressHelper"

    ''' <summary>
    ''' Selects the cell as the button's action. Any exception from the selection is swallowed,
    ''' so a button press never propagates a selection failure.
    ''' </summary>
    Friend Sub InvokeButtonAction()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_40"))
        End If

        Try
            grid.SelectGridItem(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only Button and EditButton styles select the cell. When that leaves the cell inactive,
    ''' the grid is repainted at once and the cell's elements are dirtied so the pressed button
    ''' is redrawn. ClickCellButton is raised for every style, including when no selection was
    ''' attempted.
    ''' </summary>
    Friend Sub HandleButtonClick()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        If ColumnStyle.Button = Me.Column.StyleResolved OrElse ColumnStyle.EditButton = Me.Column.StyleResolved Then
            Me.InvokeButtonAction()
            If Me IsNot Me.Column.Layout.ActiveCell Then
                Me.Column.Layout.Grid.Update()
                Dim element As UIElement = Me.GetUIElement()
                element.DirtyChildElements()
            End If
        End If

        grid.RaiseGridEvent(GridEventIds.ClickCellButton, New CellEventArgs(Me))
    End Sub

#End Region ' InternalOnButtonPressHelper

#Region "SetCycledCheckState"

    ''' <summary>
    ''' Cycles a check state. Unchecked goes to Checked. Checked goes to Indeterminate only for
    ''' the tri-state style and otherwise back to Unchecked. Indeterminate, or any other value,
    ''' goes to Unchecked. So a tri-state column goes Unchecked, Checked, Indeterminate,
    ''' Unchecked, while a two-state column alternates.
    ''' </summary>
    Private Function GetNextCheckState(ByVal currentState As CheckState) As CheckState
        Dim nextState As CheckState
        Select Case currentState
            Case CheckState.Unchecked
                nextState = CheckState.Checked
            Case CheckState.Checked
                If ColumnStyle.TriStateCheckBox = Me.Column.StyleResolved Then
                    nextState = CheckState.Indeterminate
                Else
                    nextState = CheckState.Unchecked
                End If
            Case CheckState.Indeterminate
                nextState = CheckState.Unchecked
            Case Else
                nextState = CheckState.Unchecked
        End Select
        Return nextState
    End Function

#End Region ' SetCycledCheckState

#Region "InternalCycleCheckBox"

    ''' <summary>
    ''' Acts only when the cell has an element in the active scroll regions and its column uses
    ''' a CheckEditor. The cell is activated and put into edit mode first, because the new state
    ''' is written to the shared column editor and would otherwise land on whatever cell that
    ''' editor is showing.
    ''' </summary>
    Friend Sub ToggleCheckState()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        Dim cellElement As CellUIElement = CType(Me.GetUIElement(Me.Layout.Grid.ActiveRowScrollRegion, Me.Layout.Grid.ActiveColScrollRegion, False), CellUIElement)
        If cellElement Is Nothing Then
            Return
        End If

        If Me.Column Is Nothing Then
            Return
        End If

        Dim editor As EmbeddableEditorBase = Me.Column.Editor
        If editor Is Nothing Then
            Return
        End If

        If Not TypeOf editor Is CheckEditor Then
            Return
        End If

        If Me IsNot Me.Layout.ActiveCell OrElse Not Me.IsInEditMode Then
            Me.TryActivateEdit(False, True)
            If Me IsNot Me.Layout.ActiveCell OrElse Not Me.IsInEditMode Then
                Return
            End If
        End If

        Dim checkEditor As CheckEditor = CType(editor, CheckEditor)
        ' The next state is computed from the editor's current state, not the cell's stored
        ' value, so repeated toggles during one edit session keep cycling.
        checkEditor.CheckState = Me.GetNextCheckState(checkEditor.CheckState)
    End Sub

#End Region ' InternalCycleCheckBox

#End Region ' Private/Internal

#End Region ' Methods

#Region "Properties"

#Region "Public"

#Region "Activation"

    ''' <summary>
    ''' Determines how the object will respond to activation.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">
    ''' This property enables you to determine whether individual cells allow updates and or appear disabled.
    ''' </p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Activation() As Activation
        Get
            ' Returns only the cell-level setting. Code deciding editability should read
            ' ActivationResolved, which also weighs the row's activation.
            Return Me._activation
        End Get

        Set(ByVal Value As Infragistics.Win.UltraWinGrid.Activation)
            ' Undefined enum values are rejected before any state changes.
            If Not System.Enum.IsDefined(GetType(Infragistics.Win.UltraWinGrid.Activation), Value) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_32"))
            End If

            ' On a real change the whole row is invalidated, because a change in activation
            ' alters how the row's cells are drawn, and listeners are notified.
            If Me._activation <> Value Then
                Me._activation = Value
                If Me.Row IsNot Nothing Then
                    Me.Row.InvalidateItem(True)
                End If
                Me.NotifyPropChange(PropertyIds.Activation, Nothing)
            End If
        End Set
    End Property

#End Region ' Activation

#Region "Height"
    ' Delegates the work to the associated Row object.
    Public ReadOnly Property Height() As Integer
        Get
            ' A cell has no height of its own; it always matches its row.
            Return Me.Row.Height
        End Get
    End Property
#End Region ' Height

    ''' <summary>
    ''' The getter reports the base selection flag. The setter does not write that flag: it asks
    ''' the grid to change the selection, and the flag is updated later through
    ''' SetSelectedState.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Overrides Property Selected() As Boolean
        Get
            Return Me.selectedValue
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the current selection state does nothing.
            If Me.selectedValue <> Value Then

                Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)

                If Not grid Is Nothing Then

                    ' With no cell selection strategy for the band, single selection is
                    ' assumed.
                    Dim singleSelect As Boolean = True
                    Dim selStrategy As Infragistics.Win.UltraWinGrid.SelectionStrategyBase = CType(Me.Band, UltraGridBandBase).SelectionStrategyCell
                    If Not selStrategy Is Nothing Then
                        singleSelect = selStrategy.IsSingleSelect
                    End If

                    ' Selecting a cell first clears any row selection. If that clearing is
                    ' cancelled, the cell selection is abandoned too, so rows and cells are
                    ' not left selected together.
                    If grid.TryClearRowSelection() Then
                        Return
                    End If

                    grid.ChangeItemSelection(Me, singleSelect, Value)
                End If
            End If
        End Set
    End Property

#Region "TabStop"

    ''' <summary>
    ''' Determines whether the object can receive focus via TAB navigation.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This property is similar to the <see cref="UltraGridColumn.TabStop"/> property except that it works on an individual cell basis.
    ''' <seealso cref="UltraGridColumn.TabStop"/>
    ''' </p>
    ''' </remarks>
    Public Property TabStop() As DefaultableBoolean
        Get
            ' Returns the raw setting, which may be Default; IsTabStop gives the effective
            ' answer.
            Return Me._tabStop
        End Get
        Set(ByVal Value As DefaultableBoolean)
            ' Undefined enum values are rejected before any state changes.
            If Not System.Enum.IsDefined(GetType(DefaultableBoolean), Value) Then
                Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_33"))
            End If

            If Me._tabStop <> Value Then
                Me._tabStop = Value
                Me.NotifyPropChange(PropertyIds.TabStop, Nothing)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indicates whether the cell will receive the focus during tab navigation.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This value is determined by the value of the <see cref="TabStop"/> and <see cref="UltraGridColumn.TabStop"/> Properties.  It 
    ''' will return True if the TabStop property is set to True or if the TabStop property is set to Default and the column's TabStop property is set to 
    ''' True.</p>
    ''' <seealso cref="UltraGridColumn.TabStop"/>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property IsTabStop() As Boolean
        Get
            ' An explicit True or False on the cell wins. Default falls through to the column,
            ' so Default with a column TabStop of False means tabbing skips this cell.
            Select Case Me._tabStop
                Case DefaultableBoolean.True
                    Return True

                Case DefaultableBoolean.False
                    Return False

            End Select

            Return Me.Column.TabStop
        End Get
    End Property

#End Region ' TabStop

#Region "Text"

    ''' <summary>
    ''' Gets the contents of the cell as text.
    ''' </summary>
    ''' <remarks>
    ''' <p class="note">
    ''' <b>Note:</b> While the cell is in edit mode this property returns the text currently being edited.
    ''' </p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Text() As String
        Get
            ' Text is taken from the editor only while both the cell and the shared column
            ' editor are in edit mode. Otherwise it is the column's formatted text for this
            ' row, so it reflects the stored value and not unsaved edits.
            If Me.IsInEditMode AndAlso Me.Column.Editor IsNot Nothing AndAlso Me.Column.Editor.IsInEditMode Then
                Return Me.Column.Editor.CurrentEditText
            Else
                Return Me._column.GetText(Me.Row)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns whatever SetDisplayText last stored, or Nothing if it was never called.
    ''' </summary>
    Friend ReadOnly Property DisplayText() As String
        Get
            Return Me._displayText
        End Get
    End Property

#End Region ' Text

#Region "OriginalValue"
    ''' <summary>
    ''' Gets the original value of the cell.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">
    ''' For a bound column this is the value from the underlying datasource prior to the edit operation.
    ''' For an unbound column this is the original value of the unbound data.
    ''' </p>
    ''' <note type="note">To restore the original value of cell while in edit mode use the <see cref="UltraGridLayoutBase.ActiveCellEmbeddableElement"/>'s <b>Value</b> property.</note>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property OriginalValue() As Object
        Get
            ' in the case of an unbound column use the the unbound data value
            ' 
            If Not Me._column.IsBound Then
                ' For unbound columns the tracker's original is returned. The private field is
                ' checked rather than UnboundData, so reading the original never creates a
                ' tracker; a cell with none reports Nothing.
                If Me._unboundData IsNot Nothing Then
                    Return Me._unboundData.Original
                End If

                Return Nothing
            End If

            ' For bound columns the row's value is read once and cached. ClearOriginalValue
            ' must be called when a new original should be captured, otherwise later edits
            ' still compare against the first value seen.
            If Me._originalValue Is Nothing Then
                Me._originalValue = Me.Row.GetCellValue(Me._column)
            End If

            Return Me._originalValue
        End Get
    End Property

    ''' <summary>
    ''' Drops the cached original, so the next OriginalValue read captures the row's value at
    ''' that time.
    ''' </summary>
    Friend Sub ClearOriginalValue()
        Me._originalValue = Nothing
    End Sub
#End Region ' OriginalValue

#Region "Value"
    ''' <summary>
    ''' Gets the value of the cell.
    ''' </summary>
    ''' <remarks Example="CELL_VALUE">
    ''' The purpose of this property is to provide a single, easy to use, interface to both 
    ''' the <b>Text</b> and the <b>OriginalValue</b> Properties. By default, if the cell is not in EditMode 
    ''' the value returned will be the same as the value or text returned by the <b>OriginalValue</b>
    ''' or <b>Text</b> properties.
    ''' 
    ''' <example caption="CellUIElement">
    ''' <p class="body">The codeblock below will return the value contained in the active cell.
    ''' </p>
    ''' <code language="VB">
    ''' Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
    '''   Dim c as UltraGridCell = ultraGrid1.ActiveCell            
    '''   MessageBox.Show("Items value is: " &amp; CStr(c.Value) )
    ''' End Sub
    ''' </code>
    ''' <code language="C#">
    ''' private void btnUp_Click(object sender, EventArgs e) {
    '''   UltraGridCell c = ultraGrid1.ActiveCell;
    '''   MessageBox.Show("Items value is: " + (string)c.Value)
    ''' }
    ''' </code>		        
    ''' </example>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Value() As Object
        Get
            ' In the designer no data is read; the row supplies a value suited to the column's
            ' data type.
            If Me.Band.Layout.Grid.DesignMode Then
                Return Me.Row.GetDesignTimeValue(Me.Column.DataType)
            End If

            'If the column is unbound...
            If Not Me._column.IsBound Then
                ' Get the value from the unbound data associated with the 
                ' cell
                Dim data As ValueTracker = Me.UnboundData
                ' UnboundData creates a tracker on demand, so reading Value on an unbound cell
                ' allocates one even if nothing was ever stored.
                If Not data Is Nothing Then
                    Dim cellValue As Object = data.Current

                    ' A Boolean column shown as a two-state CheckBox cannot display a null, so
                    ' Nothing or DBNull is reported as False. Tri-state and other styles still
                    ' get the null through.
                    If cellValue Is Nothing OrElse TypeOf cellValue Is System.DBNull Then
                        If Not Me.Column Is Nothing _
                            AndAlso GetType(System.Boolean) Is Me.Column.DataType _
                            AndAlso Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox = Me.Column.StyleResolved Then
                            ' No null value support for booleans when displayed as check boxes.
                            '
                            cellValue = False
                        End If
                    End If
                    Return cellValue
                End If

                ' if we did not find the unbound data return null
                '     
                Return Nothing
            End If

            ' Bound values always come fresh from the row, unlike OriginalValue, which is
            ' cached.
            Return Me.Row.GetCellValue(Me._column)

        End Get
        Set(ByVal value As Object)
            Me.Row.SetCellValue(Me, value)
        End Set
    End Property
#End Region ' Value

#Region "Width"
    ' Delegates the work to the associated Column object.
    '
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Width() As Integer
        Get
            ' Cells take their width from the column, so all cells of a column are always the
            ' same width.
            Return Me._column.Width
        End Get
    End Property
#End Region ' Width

#Region "SelStart"

    ''' <summary>
    ''' Gets or sets the starting point of text selected.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelStart() As Integer
        Get
            ' Selection properties work only while the cell is editing with an editor that has
            ' selectable text; anything else throws. The editor is taken from the layout's
            ' editor in edit mode, which is the one active for this cell when IsInEditMode is
            ' True.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            Return editor.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            ' Same preconditions as the getter. The value goes straight to the editor, so
            ' range checks are left to it.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            editor.SelectionStart = Value
        End Set
    End Property

#End Region ' SelStart

#Region "Activated"

    ''' <summary>
    ''' Returns or sets whether the cell is active. Read/write.
    ''' </summary>
    Public Overrides Property Activated() As Boolean
        Get
            ' The cell is active cell if it is the active cell within its band.
            ' 
            Return Me Is Me.Column.Band.Layout.ActiveCell
        End Get
        Set(ByVal Value As Boolean)
            ' Whether the cell is active is answered by the layout: the cell is active only
            ' when it is the layout's active cell.
            Dim grid As UltraGrid = TryCast(Me._column.Band.Layout.Grid, UltraGrid)
            If grid Is Nothing Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_37"))
            End If

            ' If the cell is disabled we allow setting Activated to false,
            ' but we throw an exception if it is set to true.
            If Me.IsDisabled Then
                ' A disabled cell may still be deactivated; only making it active throws.
                If Value Then
                    Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_38"))
                End If
            End If

            ' Activation goes through the grid's ActiveCell, which raises the usual activation
            ' events and may refuse.
            If Value Then
                grid.ActiveCell = Me
                Return
            End If

            ' False clears the active cell only when it is this cell, so deactivating an
            ' inactive cell never disturbs another cell.
            If Me.Activated Then
                grid.ActiveCell = Nothing
            End If
        End Set
    End Property
#End Region 'Activated

#Region "SelLength"

    ''' <summary>
    ''' Gets or sets the number of characters in the selected text.
    ''' </summary>
    ''' <remarks>
    ''' <p class="body">This property applies only to editable cells.  </p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelLength() As Integer
        Get
            ' Same rules as SelStart: edit mode and selectable text are required, otherwise an
            ' exception is thrown.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            Return editor.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            ' The new length is passed to the editor unchecked.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            editor.SelectionLength = Value
        End Set
    End Property

#End Region ' SelLength

#Region "SelText"

    ''' <summary>
    ''' Gets or sets the string containing the currently selected text. Read/Write.
    ''' </summary>
    ''' <remarks>
    ''' <p class="note">
    ''' <b>Note:</b> This property is initially an empty string if no text is selected. 
    ''' If you set this property to a new string, the currently selected text is replaced by the new text.
    ''' </p>
    ''' <p class="body">This property applies only to editable cells.</p>
    ''' </remarks>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelText() As String
        Get
            ' Same edit mode and selectable text requirements as the other selection
            ' properties.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            Return editor.SelectedText
        End Get
        Set(ByVal Value As String)
            ' Assigning replaces the editor's selected text with the given string.
            If Not Me.IsInEditMode Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_343"))
            End If

            Dim editor As EmbeddableEditorBase = Me.Layout.EditorInEditMode

            If Not editor.SupportsSelectableText Then
                Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_344"))
            End If

            editor.SelectedText = Value
        End Set
    End Property

#End Region ' SelText

#End Region ' Public

#Region "Internal Properties"

    ''' <summary>
    ''' Marks selection changes caused by this item as cell selection changes.
    ''' </summary>
    Friend Overrides ReadOnly Property SelectChangeType() As SelectChangeCategory
        Get
            Return SelectChangeCategory.Cell
        End Get
    End Property

#End Region ' Internal Properties

#End Region ' Properties

#Region "Event Handlers"

#Region "OnSubObjectPropChanged"

    ''' <summary>
    ''' Handles notifications from sub-objects. While the row's InitializeRow event is running,
    ''' notifications are ignored, so appearance changes made there cause no repeated
    ''' invalidation.
    ''' </summary>
    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
        ' don't invalidate our display elements if we are in the 
        ' initialize row event.
        ' 
        If Me.Row.InInitializeRowEvent Then
            Return
        End If

        ' Only the cell's own appearance is handled. The cell is invalidated and the
        ' notification is passed on under the Appearance id with the original change attached,
        ' so listeners can see which property changed.
        If propChange.Source Is Me._appearance Then
            Me.InvalidateItem(True)

            Me.NotifyPropChange(PropertyIds.Appearance, propChange)
            Return
        End If
    End Sub
#End Region ' OnSubObjectPropChanged

#End Region ' Event Handlers

#Region "Properties"

#Region "Public Properties"

#Region "IsInEditMode"
    ''' <summary>
    ''' Indicates whether the cell's editor is in recieving input.
    ''' </summary>
    Public Property IsInEditMode() As Boolean
        Get
            ' The setter only flips the flag. It neither starts nor ends the editor, so using
            ' it alone can leave the cell and the editor disagreeing.
            Return Me._inEditMode
        End Get
        Set(ByVal Value As Boolean)
            If Me._inEditMode <> Value Then
                Me._inEditMode = Value
            End If
        End Set
    End Property

#End Region ' IsInEditMode

#Region "IsActiveCell"
    ''' <summary>
    ''' Returns True if cell is the active cell
    ''' </summary>
    Public ReadOnly Property IsActiveCell() As Boolean
        Get
            ' Asks the layout through the row's band, so it gives the same answer as
            ' Activated.
            Return Me.Row.Band.Layout.ActiveCell Is Me
        End Get
    End Property
#End Region ' IsActiveCell

#End Region ' Public Properties

#Region "Internal Properties"

#Region "IsHidden"

    ''' <summary>
    ''' A cell is hidden if either its column or its row is hidden.
    ''' </summary>
    Friend ReadOnly Property Hidden() As Boolean
        Get
            Return Me.Column.Hidden OrElse Me.Row.Hidden
        End Get
    End Property

#End Region ' IsHidden

#Region "Layout"

    ''' <summary>
    ''' Every layout query in this class goes through the row's band; a cell without a row
    ''' cannot reach its layout.
    ''' </summary>
    Friend ReadOnly Property Layout() As UltraGridLayout
        Get
            Return Me.Row.Band.Layout
        End Get
    End Property

#End Region ' Layout

    ''' <summary>
    ''' Finds the row's element first. With verifyElements the layout may rebuild its elements
    ''' before returning, so the search sees up-to-date positions. The CellUIElement is then
    ''' matched by this column, this row and the given scroll regions, since the same cell can
    ''' appear once per region.
    ''' </summary>
    Public Overrides Function GetUIElement(ByVal rsr As RowScrollRegion, ByVal csr As ColScrollRegion, ByVal verifyElements As Boolean) As UIElement
        Dim resultElement As UIElement = Me.Row.Band.Layout.GetRowElement(verifyElements)

        If Nothing Is resultElement Then
            Return Nothing
        End If

        Return resultElement.GetDescendant(GetType(CellUIElement), Me._column, Me.Row, rsr, csr)
    End Function

#Region "DirtyInEditElement"

    ''' <summary>
    ''' Only a cell in edit mode is refreshed, because only then is its editor drawn inside the
    ''' element.
    ''' </summary>
    Friend Sub MarkEditElementDirty()
        If Me.IsInEditMode Then
            Dim cellElement As CellUIElement = CType(Me.GetUIElement(), CellUIElement)
            If cellElement IsNot Nothing Then
                cellElement.DirtyChildElements()
            End If
        End If
    End Sub

#End Region ' DirtyInEditElement

#Region "ExitEditMode"

    ''' <summary>
    ''' Normal exit that applies the edited value. Returns True when the cell stays in edit mode
    ''' because the editor refused to exit.
    ''' </summary>
    Friend Function ExitEditMode() As Boolean
        Return Me.ExitEditModeCore(False, False)
    End Function

    ''' <summary>
    ''' cancel True discards the editor's value on exit. The return value has the same meaning
    ''' as ExitEditMode.
    ''' </summary>
    Friend Function TryExitEditMode(ByVal cancel As Boolean) As Boolean
        Return Me.ExitEditModeCore(cancel, False)
    End Function

#End Region ' ExitEditMode

#End Region ' Internal Properties

#End Region ' Properties

#Region "Methods"

#Region "Private/Internal"

#Region "Editor hooks"

    ''' <summary>
    ''' Any earlier editor is detached first, so the cell never listens to two editors and never
    ''' subscribes twice to the same one.
    ''' </summary>
    Friend Sub AttachEditor(ByVal editor As EmbeddableEditorBase)
        Me.DetachEditor()
        Me._lastActiveEditor = editor
        AddHandler Me._lastActiveEditor.ValueChanged, Me.CellChangeEventHandler
    End Sub

    ''' <summary>
    ''' Safe to call when nothing is attached. It unhooks through the cached delegate so the
    ''' removal matches the earlier AddHandler.
    ''' </summary>
    Friend Sub DetachEditor()
        If Me._lastActiveEditor IsNot Nothing Then
            RemoveHandler Me._lastActiveEditor.ValueChanged, Me.CellChangeEventHandler
            Me._lastActiveEditor = Nothing
        End If
    End Sub

#End Region ' Editor hooks

#Region "CommitEditValue"

    ''' <summary>
    ''' Lets other code see whether a commit is in progress for this cell.
    ''' </summary>
    Friend ReadOnly Property InCommitEditValue() As Boolean
        Get
            Return Me._inCommitEditValue
        End Get
    End Property

    ''' <summary>
    ''' Returns True when there is nothing to commit or the value was committed, and False when
    ''' there is no editor or the commit failed. On failure with handleErrors True,
    ''' stayInEditMode is set from the CellDataError arguments. With handleErrors False the
    ''' error is thrown instead. stayInEditMode is left unchanged when nothing fails.
    ''' </summary>
    Friend Function CommitEditValue(ByRef stayInEditMode As Boolean, ByVal handleErrors As Boolean) As Boolean
        Dim wasInCommitEditValue As Boolean = Me._inCommitEditValue
        Me._inCommitEditValue = True
        Try
            Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
            Dim editor As EmbeddableEditorBase = Me.Column.Editor
            If editor Is Nothing Then
                Return False
            End If

            Dim errorMessage As String = Nothing
            Dim isValid As Boolean = True
            ' The current value is read through Value, so unbound cells compare against their
            ' tracker and two-state Boolean check boxes against False instead of null.
            Dim currentValue As Object = Me.Value
            Dim editValue As Object = Nothing
            Dim lastException As Exception = Nothing

            Try
                ' An editor that cannot produce a typed value marks the commit invalid. Its
                ' raw text is kept so the error path still has something to report.
                editValue = editor.Value
                If editValue Is Nothing Then
                    editValue = System.DBNull.Value
                End If
            Catch ex As Exception
                lastException = ex
                isValid = False
                errorMessage = "Value in editor is not valid." & vbLf & ex.Message
                editValue = editor.CurrentEditText
            End Try

            ' A reference check against the current value, with Nothing treated as DBNull.
            ' DBNull is a single shared instance, so an editor returning Nothing (turned into
            ' DBNull above) for a cell that is Nothing or DBNull counts as unchanged here.
            If editValue Is If(currentValue, System.DBNull.Value) Then
                Return True
            End If

            If editValue IsNot Nothing AndAlso currentValue IsNot Nothing Then
                ' An editor value equal to the column's null text counts as unchanged when the
                ' cell already holds DBNull, so displaying and re-committing null text does
                ' not write a string into the row.
                If editValue.Equals(CObj(Me.Column.NullTextResolved)) AndAlso TypeOf currentValue Is System.DBNull Then
                    Return True
                End If

                ' Values of the same type are compared directly. Otherwise the edit value is
                ' converted to the column's data type and compared, then compared as strings.
                ' For example, an editor string "5" against a current Integer 5 converts to 5
                ' and matches, so nothing is written.
                If editValue.GetType() Is currentValue.GetType() Then
                    If editValue.Equals(currentValue) Then
                        Return True
                    End If
                Else
                    Dim convertedValue As Object = Me.Column.ConvertToDataType(editValue)
                    If convertedValue IsNot Nothing AndAlso convertedValue.Equals(currentValue) Then
                        Return True
                    End If

                    Dim editText As String = editValue.ToString()
                    Dim currentText As String = currentValue.ToString()
                    If editText.Equals(currentText) Then
                        Return True
                    End If
                End If
            End If

            ' Even when the values differ, nothing is written unless the editor raised
            ' ValueChanged during this edit session.
            If Not Me._editorValueChanged Then
                Return True
            End If

            ' A failed read above or an editor that reports itself invalid blocks the write.
            ' The editor's failure message is kept if there was one, otherwise a generic
            ' resource message is used.
            If Not isValid OrElse Not editor.IsValid Then
                isValid = False
                If errorMessage Is Nothing Then
                    errorMessage = Infragistics.Shared.SR.GetString("ErrMSgEditorValNotValid")
                End If
            End If

            ' For DateTime columns a non-DateTime edit value is converted. It is replaced only
            ' when the conversion really yields a DateTime; otherwise the original value goes
            ' on to be written as it is.
            If isValid AndAlso Me._column.DataType Is GetType(System.DateTime) AndAlso Not TypeOf editValue Is System.DateTime Then
                Dim dateValue As Object = Me.Column.ConvertToDataType(editValue)
                If TypeOf dateValue Is System.DateTime Then
                    editValue = dateValue
                End If
            End If

            If isValid Then
                Dim valueSet As Boolean = False
                Try
                    ' Nothing, an empty string and DBNull are all treated as empty, and the
                    ' column's Nullable setting decides what is stored.
                    If editValue Is Nothing OrElse (TypeOf editValue Is String AndAlso DirectCast(editValue, String).Length = 0) OrElse TypeOf editValue Is System.DBNull Then
                        ' Automatic applies only to bound columns. The null value is an empty
                        ' string for a non-nullable column and DBNull otherwise, but any
                        ' non-string data type always gets DBNull. For example, an emptied
                        ' non-nullable String column stores an empty string, while an emptied
                        ' Integer column stores DBNull. An unbound Automatic column keeps the
                        ' empty value unchanged.
                        If Me._column.Nullable = Infragistics.Win.UltraWinGrid.Nullable.Automatic AndAlso Me._column.IsBound Then
                            Dim nullValue As Object
                            If Not Me._column.IsNullable Then
                                nullValue = String.Empty
                            Else
                                nullValue = System.DBNull.Value
                            End If
                            editValue = nullValue
                            If GetType(String) IsNot Me._column.DataType Then
                                editValue = System.DBNull.Value
                            End If
                        ElseIf Infragistics.Win.UltraWinGrid.Nullable.EmptyString = Me._column.Nullable Then
                            editValue = String.Empty
                        ElseIf Infragistics.Win.UltraWinGrid.Nullable.Null = Me._column.Nullable Then
                            editValue = System.DBNull.Value
                        End If
                    End If

                    ' Writing the value may throw, for example when the data source rejects
                    ' it. The exception is kept for the error path instead of escaping here.
                    Me.Value = editValue
                    valueSet = True
                Catch ex As Exception
                    valueSet = False
                    lastException = ex
                    isValid = False
                End Try

                If valueSet Then
                    Dim valueCommitted As Boolean = False
                    ' In OnCellChange and OnCellChangeOrLostFocus modes, an existing row is
                    ' written back at once. The add row, and every other update mode, only
                    ' records that a cell value was committed, leaving the row update for
                    ' later.
                    If grid IsNot Nothing _
                        AndAlso (grid.UpdateMode = UpdateMode.OnCellChange OrElse grid.UpdateMode = UpdateMode.OnCellChangeOrLostFocus) _
                        AndAlso Me.Row IsNot Nothing AndAlso Not Me.Row.IsAddRow Then
                        Me.Row.Update()
                    Else
                        Me.Row.OnCellValueCommitted()
                        valueCommitted = True
                    End If

                    ' After an immediate row update, unbound cells still report the committed
                    ' cell value, since the row update alone does not account for them.
                    If Not Me.Column.IsBound AndAlso Not valueCommitted Then
                        Me.Row.OnCellValueCommitted()
                    End If

                    ' In variable-height card view a new value can change the card's height,
                    ' so the whole data area is rebuilt, not just this cell.
                    If Me.Band.CardView AndAlso Me.Band.CardSettings.Style = CardStyle.VariableHeight Then
                        Me.Band.Layout.UIElement.GetDescendant(GetType(DataAreaUIElement)).DirtyChildElements()
                    End If

                    Me.InvalidateItem(True)
                    Return True
                End If
            End If

            ' Without an UltraGrid no error events can be raised; the method falls through and
            ' returns False quietly.
            If grid IsNot Nothing Then
                ' When the caller does not want errors handled, the exception from reading or
                ' writing is rethrown if there was one. Otherwise an exception carrying the
                ' validation message is thrown.
                If Not handleErrors Then
                    If lastException IsNot Nothing Then
                        Throw lastException
                    End If
                    Throw New Exception(errorMessage)
                End If

                ' CellDataError is given the layout's force-exit flag, so handlers can tell
                ' that the edit is being ended regardless of their choice.
                Dim errorArgs As New CellDataErrorEventArgs(Me.Layout.ForceExitEditOperationFlag)
                grid.RaiseGridEvent(GridEventIds.CellDataError, errorArgs)

                ' Handlers can ask for the general DataError event, which receives the
                ' exception, the rejected value, the row and this cell.
                If errorArgs.RaiseErrorEvent Then
                    Dim errorInfo As New DataErrorInfo(lastException, editValue, Me.Row, Me, DataErrorSource.CellUpdate, _
                        Infragistics.Shared.SR.GetString("DataErrorCellUpdateUnableToUpdateValue", If(lastException IsNot Nothing, lastException.Message, "")))
                    grid.RaiseDataError(errorInfo)
                End If

                ' Restoring puts the cell's current value back into the editor and clears
                ' DataChanged, leaving the edit as if it had not happened.
                If errorArgs.RestoreOriginalValue Then
                    editor.Value = Me.Value
                    Me.SetDataChanged(False)
                End If

                stayInEditMode = errorArgs.StayInEditMode
            End If
        Finally
            ' Restored rather than cleared, so a commit nested inside another leaves the outer
            ' call's flag intact.
            Me._inCommitEditValue = wasInCommitEditValue
        End Try

        Return False
    End Function

#End Region ' CommitEditValue

#Region "ExitEditModeHelper"

    ''' <summary>
    ''' Returns True only when the editor refused to exit and the cell is still in edit mode;
    ''' every other outcome returns False. cancel decides whether the editor applies its value,
    ''' and forceExit is passed on to the editor.
    ''' </summary>
    Friend Function ExitEditModeCore(ByVal cancel As Boolean, ByVal forceExit As Boolean) As Boolean
        If Me._inExitEditMode Then
            Return False
        End If

        ' A cell that is not being edited has nothing to exit; this also counts as success.
        If Not Me.IsInEditMode Then
            Return False
        End If

        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return False
        End If

        Dim editor As EmbeddableEditorBase = Me.Column.Editor
        ' With no editor left, the layout's record of the element being edited and the cell's
        ' flag are cleared directly so they cannot stay stale.
        If editor Is Nothing Then
            Me.Layout.EmbeddableElementBeingEdited = Nothing
            Me.IsInEditMode = False
            Return False
        End If

        ' These layout flags are set before the editor exits, so code running during the exit
        ' (for example the error arguments in CommitEditValue) can see whether the exit is
        ' forced or cancelling.
        Me.Layout.ForceExitEditOperationFlag = forceExit
        Me.Layout.CancellingEditOperationFlag = cancel

        Dim exited As Boolean = False
        ' Focus is recorded before exiting, because the editor loses it during the exit; it
        ' decides below whether the grid takes focus back.
        Dim editorHadFocus As Boolean = editor.Focused
        ' The guard flag is cleared in Finally, so an editor that throws does not leave the
        ' cell unable to exit later.
        Try
            Me._inExitEditMode = True
            exited = editor.ExitEditMode(forceExit, Not cancel)
        Finally
            Me._inExitEditMode = False
        End Try

        If exited Then
            Me.Layout.EmbeddableElementBeingEdited = Nothing
        End If

        ' The editor refused to exit, so focus is put back into it and the user can correct
        ' the value. The permission assert and any focus failure are handled as in
        ' CancelUpdate.
        If Not exited Then
            If editor.CanFocus Then
                Try
                    If Infragistics.Shared.DisposableObject.HasSamePublicKey(editor.GetType()) Then
                        Dim permission As New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                        permission.Assert()
                    End If
                    editor.Focus()
                Catch
                End Try
            End If
            Return True
        End If

        ' Exit succeeded. The flag is cleared first, then the layout is told edit mode has
        ' ended, then the editor's ValueChanged is unhooked, so later editor activity for
        ' other cells no longer marks this cell as changed.
        Me.IsInEditMode = False
        Me.Layout.OnEditModeExited()
        Me.DetachEditor()

        ' Focus goes back to the grid only if the editor had it and the grid is not in the
        ' middle of losing focus, which would otherwise pull focus back from another control.
        If Not grid._isLeaveInProgress Then
            If editorHadFocus Then
                Try
                    If Infragistics.Shared.DisposableObject.HasSamePublicKey(Me.Layout.Grid.GetType()) Then
                        Dim permission As New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                        permission.Assert()
                    End If
                    Me.Layout.Grid.Focus()
                Catch
                End Try
            End If
        End If

        Me.InvalidateItem(True)
        Return False
    End Function

#End Region ' ExitEditModeHelper

#Region "Activate helpers"

    ''' <summary>
    ''' Activation without edit mode, passing byMouse True. Like Activate, True means failure.
    ''' </summary>
    Friend Overrides Function TryActivate() As Boolean
        Return Me.ActivateCore(True, False, False)
    End Function

    ''' <summary>
    ''' Same as TryActivate but lets the caller say whether the mouse caused it.
    ''' </summary>
    Friend Overrides Function TryActivateWith(ByVal byMouse As Boolean) As Boolean
        Return Me.ActivateCore(byMouse, False, False)
    End Function

    ''' <summary>
    ''' Used by DroppedDown and ToggleCheckState to make the cell active and editing in one
    ''' step.
    ''' </summary>
    Friend Overrides Function TryActivateEdit(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean) As Boolean
        Return Me.ActivateCore(byMouse, enterEditMode, False)
    End Function

    ''' <summary>
    ''' True means failure, as in Activate. A cell that is already in edit mode returns True
    ''' without entering again. dropDown only forces edit mode here; no drop-down is opened. The
    ''' pivot is set after entering edit mode so a later range selection starts from this cell.
    ''' </summary>
    Friend Overrides Function ActivateCore(ByVal byMouse As Boolean, ByVal enterEditMode As Boolean, ByVal dropDown As Boolean) As Boolean
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_37"))
        End If

        If Me.Activate() Then
            Return True
        End If

        If Me.IsInEditMode Then
            Return True
        End If

        If enterEditMode OrElse dropDown Then
            Me.EnterEditMode(byMouse)
            grid.SetPivotForItem(Me, False)
        End If

        Return False
    End Function

#End Region ' Activate helpers

#Region "IsNotOnEditButton"

    ''' <summary>
    ''' Only drop-down style columns have this button. The row element is hit-tested with its
    ''' elements verified, and the point counts only if the element found is a drop-down button
    ''' whose context is this cell and whose clip rectangle contains the point, so a partly
    ''' hidden button is not hit outside its visible part.
    ''' </summary>
    Friend Function IsPointOverDropDownButton(ByVal point As Point) As Boolean
        If Me.Column.IsColumnStyleDropDown Then
            Dim element As UIElement = Me.Layout.GetRowElement(True)
            If element IsNot Nothing Then
                element = element.ElementFromPoint(point)
                If element IsNot Nothing AndAlso TypeOf element Is DropDownButtonUIElement AndAlso element.GetContext(GetType(UltraGridCell), True) Is Me Then
                    If element.ClipRect.Contains(point) Then
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

#End Region ' IsNotOnEditButton

#Region "InternalEnterEditMode"

    ''' <summary>
    ''' Enters edit mode as if by mouse. It returns True when edit mode was not entered, as
    ''' EnterEditModeCore does.
    ''' </summary>
    Friend Function TryEnterEditMode() As Boolean
        Return Me.EnterEditModeCore(True, False)
    End Function

    Friend Function EnterEditMode(ByVal byMouse As Boolean) As Boolean
        Return Me.EnterEditModeCore(byMouse, False)
    End Function

    ''' <summary>
    ''' Sets only the flag. It neither starts nor ends the editor.
    ''' </summary>
    Friend Sub SetInEditMode(ByVal inEditMode As Boolean)
        Me._inEditMode = inEditMode
    End Sub

    ''' <summary>
    ''' Returns False only when a needed part is missing. Once the editor has been asked to
    ''' enter edit mode it returns True whether or not that worked, so callers must check
    ''' editor.IsInEditMode, as EnterEditModeCore does.
    ''' </summary>
    Friend Function BeginEditing(ByVal byMouse As Boolean) As Boolean
        ' The cell is scrolled into the active regions first so its UI element exists and can
        ' be found below.
        Me.EnsureVisibleInRegions(Me.Band.Layout.ActiveRowScrollRegion, Me.Band.Layout.GetActiveColScrollRegion(False), True)

        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return False
        End If

        Dim editor As EmbeddableEditorBase = Me.Column.Editor
        If editor Is Nothing Then
            Return False
        End If

        Dim rowElement As UIElement = Me.Layout.GetRowElement(True)
        If rowElement Is Nothing Then
            Return False
        End If

        ' The element is looked up in the active row and column scroll regions, which is where
        ' editing takes place.
        Dim cellElement As CellUIElement = CType(rowElement.GetDescendant(GetType(CellUIElement), _
            Me.Layout.Grid.ActiveRowScrollRegion, Me.Layout.Grid.ActiveColScrollRegion, Me.Row, Me), CellUIElement)
        If cellElement Is Nothing Then
            Return False
        End If

        Dim embeddableElement As EmbeddableUIElementBase = CType(cellElement.GetDescendant(GetType(EmbeddableUIElementBase)), EmbeddableUIElementBase)
        If embeddableElement Is Nothing Then
            Return False
        End If

        ' The embeddable element must already be using the column's editor; otherwise entering
        ' edit mode would attach a different editor to the element.
        If editor IsNot embeddableElement.Editor Then
            Return False
        End If

        Me.Layout.PrepareEditor(editor)

        ' Multi-line cells let the text editor accept Enter as a new line instead of treating
        ' it as navigation.
        If DefaultableBoolean.True = Me._column.CellMultiLineResolved Then
            Dim textEditor As EditorWithText = TryCast(editor, EditorWithText)
            If textEditor IsNot Nothing Then
                textEditor.AcceptsReturn = True
            End If
        End If

        Dim enteredEditMode As Boolean = editor.EnterEditMode(embeddableElement)
        ' The layout state is recorded only when the editor really entered edit mode: the
        ' element being edited, its scroll regions and the value-change hook. A failed entry
        ' therefore leaves no half-set state.
        If enteredEditMode AndAlso editor.IsInEditMode Then
            Me._inEditMode = True
            Me.Layout.EmbeddableElementBeingEdited = embeddableElement
            Me.Layout.EmbeddableElementBeingEdited_ColScrollRegion = Me.Layout.ActiveColScrollRegion
            Me.Layout.EmbeddableElementBeingEdited_RowScrollRegion = Me.Layout.ActiveRowScrollRegion
            Me.AttachEditor(editor)
            ' Earlier auto-size settings are cleared. New ones are stored only if
            ' BeforeAutoSizeEdit is not cancelled, so a cancelled event means no auto-sizing
            ' for this session.
            Me.Layout.LastAutoSizeEditEventArgs = Nothing

            Dim autoSizeArgs As New CancelableAutoSizeEditEventArgs(Me.Column.AutoSizeEdit)
            grid.RaiseGridEvent(GridEventIds.BeforeAutoSizeEdit, autoSizeArgs)
            If Not autoSizeArgs.Cancel Then
                Me.Layout.LastAutoSizeEditEventArgs = autoSizeArgs
            End If

            Me.RefreshDisplay()

            If editor.CanFocus Then
                Try
                    If Infragistics.Shared.DisposableObject.HasSamePublicKey(editor.GetType()) Then
                        Dim permission As New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                        permission.Assert()
                    End If
                    editor.Focus()
                Catch
                End Try
            End If

            ' All text is selected on entry. For example, with text of length 7 the selection
            ' starts at 0 and has length 7.
            If editor.SupportsSelectableText Then
                editor.SelectionStart = 0
                editor.SelectionLength = editor.TextLength
            End If

            ' The grid is painted at once so the editor is shown before the row is told the
            ' cell entered edit mode.
            grid.Update()
            Me.Row.OnCellEnterEditMode()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns False when edit mode was entered, or when the column has no editor, or when the
    ''' cell was already editing. It returns True when entry was skipped or refused: in design
    ''' mode, for Button style, when the cell cannot be edited, when the grid cannot take focus,
    ''' when the edit button was clicked, when clearing the selection was cancelled, or when the
    ''' editor did not enter edit mode.
    ''' </summary>
    Friend Function EnterEditModeCore(ByVal byMouse As Boolean, ByVal dropDown As Boolean) As Boolean
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_V2_NotSupportedException_309"))
        End If

        If grid.DesignMode Then
            Return True
        End If

        ' Pure button columns never edit; their clicks go through HandleButtonClick.
        If ColumnStyle.Button = Me.Column.StyleResolved Then
            Return True
        End If

        Dim editor As EmbeddableEditorBase = Me.Column.Editor
        If editor Is Nothing Then
            Return False
        End If

        If Me.IsInEditMode Then
            Return False
        End If

        If Not Me.CanEnterEditMode Then
            Return True
        End If

        ' The grid must have focus before the editor is started; if it still cannot get focus,
        ' entry is abandoned. The permission assert and any focus failure are handled as
        ' elsewhere.
        If Not Me.Layout.Grid.Focused Then
            Try
                If Infragistics.Shared.DisposableObject.HasSamePublicKey(Me.Layout.Grid.GetType()) Then
                    Dim permission As New System.Security.Permissions.UIPermission(System.Security.Permissions.UIPermissionWindow.AllWindows)
                    permission.Assert()
                End If
                Me.Layout.Grid.Focus()
            Catch
            End Try
        End If

        If Not Me.Layout.Grid.Focused Then
            Return True
        End If

        ' A mouse click on an edit button does not start editing, so the click can be handled
        ' as a button press.
        If Me._column.StyleResolved = ColumnStyle.EditButton Then
            If byMouse AndAlso Me.IsCursorOverEditButton Then
                Return True
            End If
        End If

        ' Entering edit mode clears selections first; if that clearing is cancelled, edit mode
        ' is not entered.
        Dim cancelled As Boolean = grid.TryClearSelectionByType()
        If cancelled Then
            Return True
        End If

        ' Cleared before editing starts, so CommitEditValue only counts value changes made
        ' during this session.
        Me._editorValueChanged = False
        Me.BeginEditing(byMouse)

        ' BeginEditing reports success too broadly, so the editor's own state decides.
        If Not editor.IsInEditMode Then
            Me._inEditMode = False
            Return True
        End If

        ' Scrolled again after the editor starts, because entering edit mode can change
        ' element sizes, and then the row is redrawn.
        Me._inEditMode = True
        Me.Layout.Grid.ActiveRowScrollRegion.ScrollRowIntoViewCore(Me.Row, False)
        Me.Layout.Grid.ActiveColScrollRegion.ScrollColIntoView(Me._column)
        Me.EnsureVisibleInRegions(Me.Band.Layout.ActiveRowScrollRegion, Me.Band.Layout.GetActiveColScrollRegion(False), True)
        Me.Row.RefreshDisplay()
        Return False
    End Function

#End Region ' InternalEnterEditMode

#End Region ' Private/Internal

#End Region ' Methods

#Region "Properties"

#Region "Properties.Internal"

#Region "CanEnterEditMode"

    ''' <summary>
    ''' Indicates whether PerformAction(EditCell) would result in an edit operation.
    ''' </summary>
    Public ReadOnly Property CanEnterEditMode() As Boolean
        Get
            ' Decided by the column for this row, so the same column can allow editing in some
            ' rows and not others.
            Return Me.Column.CanEditCell(Me.Row)
        End Get
    End Property

#End Region ' CanEnterEditMode

#Region "ActivationResolved"

    ''' <summary>
    ''' The cell's own activation and the row's activation for this column are compared by their
    ''' underlying integer values, and the larger one wins. A cell setting therefore takes
    ''' effect only when its value is larger than the row's.
    ''' </summary>
    Friend Overrides ReadOnly Property ActivationResolved() As Infragistics.Win.UltraWinGrid.Activation
        Get
            Dim rowCellActivation As Infragistics.Win.UltraWinGrid.Activation = Me.Row.GetCellActivation(Me._column)
            Return CType(Math.Max(CInt(Me._activation), CInt(rowCellActivation)), Infragistics.Win.UltraWinGrid.Activation)
        End Get
    End Property

#End Region ' ActivationResolved

#Region "IsCursorOverEditButton"

    ''' <summary>
    ''' Returns true if the cell is located directly under the mouse cursor
    ''' and the cursor is over the cell's edit button.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property IsCursorOverEditButton() As Boolean
        Get
            ' Uses the current mouse position, so the answer depends on where the pointer is
            ' when this is read, not on a stored click. The elements are in grid coordinates.
            Dim pt As Point = CType(Me.Layout.Grid, Control).PointToClient(Cursor.Position)
            Return Me.IsPointOverEditButton(pt)
        End Get
    End Property

    ''' <summary>
    ''' Hit-tests the row element without verifying it first. The element under the point must
    ''' be exactly a ButtonUIElement (a derived type does not count), must belong to this cell
    ''' and must contain the point within its clip rectangle.
    ''' </summary>
    Friend Function IsPointOverEditButton(ByVal pt As Point) As Boolean
        Dim ui As UIElement = Me.Layout.GetRowElement(False)

        If Nothing IsNot ui Then
            Dim element As UIElement = ui.ElementFromPoint(pt)

            If Nothing IsNot element AndAlso Me Is element.GetContext(GetType(UltraGridCell)) AndAlso element.GetType() Is GetType(ButtonUIElement) Then
                If element.ClipRect.Contains(pt) Then
                    Return True
                End If
            End If
        End If

        Return False
    End Function
#End Region ' IsCursorOverEditButton

#Region "LastValueListIndex"

    ''' <summary>
    ''' Plain storage; -1 means no remembered value-list position.
    ''' </summary>
    Friend Property LastValueListIndex() As Integer
        Get
            Return Me._lastValueListIndex
        End Get
        Set(ByVal Value As Integer)
            Me._lastValueListIndex = Value
        End Set
    End Property

#End Region ' LastValueListIndex

#Region "FieldLenResolved"

    ''' <summary>
    ''' FieldLen applies only to strings. Every other data type reports -1, which callers treat
    ''' as no length limit.
    ''' </summary>
    Friend ReadOnly Property FieldLenResolved() As Integer
        Get
            Dim fieldLen As Integer = -1

            ' FieldLen only applies to strings.
            '
            Dim dataType As System.Type = Me._column.DataType
            If dataType Is GetType(String) Then
                fieldLen = Me._column.FieldLen
            End If

            Return fieldLen
        End Get
    End Property

#End Region ' FieldLenResolved

#End Region ' Properties.Internal

#End Region ' Properties

#Region "Methods"

#Region "Private/Internal"

#Region "CellChangeEventHandler"

    ''' <summary>
    ''' Created once and then reused, so AttachEditor and DetachEditor always add and remove the
    ''' same delegate.
    ''' </summary>
    Friend ReadOnly Property CellChangeEventHandler() As System.EventHandler
        Get
            If Me._cellChangeEventHandler Is Nothing Then
                Me._cellChangeEventHandler = New System.EventHandler(AddressOf Me.OnEditorValueChanged)
            End If
            Return Me._cellChangeEventHandler
        End Get
    End Property

#End Region ' CellChangeEventHandler

#Region "OnCellContentsChanged"

    ''' <summary>
    ''' Marks the cell and its row as changed and sets the flag CommitEditValue checks.
    ''' CellChange is raised unless the layout is suppressing it, for example during value
    ''' changes it makes itself.
    ''' </summary>
    Friend Sub OnEditorValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.SetDataChanged(True)
        Me._editorValueChanged = True

        If Me.Layout.Grid IsNot Nothing AndAlso TypeOf Me.Layout.Grid Is UltraGrid AndAlso Not Me.Layout.DontFireCellChangeEvent Then
            Dim args As New CellEventArgs(Me)
            CType(Me.Layout.Grid, UltraGrid).RaiseGridEvent(GridEventIds.CellChange, args)
        End If
    End Sub

#End Region ' OnCellContentsChanged

    ''' <summary>
    ''' Toggles the cell's edit state: a cell being edited exits with its value applied,
    ''' otherwise it enters edit mode (not by mouse). The cell is redrawn either way.
    ''' </summary>
    Friend Sub FinishEditing()
        Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return
        End If

        If Me._inEditMode Then
            Me.ExitEditMode()
        Else
            Me.EnterEditMode(False)
        End If

        Me.RefreshDisplay()
    End Sub

    ''' <summary>
    ''' Ignored unless the cell is editing; the cell is then refreshed to show the pending
    ''' value.
    ''' </summary>
    Friend Sub SetPendingEditValue(ByVal pendingValue As Object)
        If Me.IsInEditMode Then
            Me._pendingEditValue = pendingValue
            Me.Refresh()
        End If
    End Sub

#End Region ' Private/Internal

#End Region ' Methods

#Region "Metods.Internal"

#Region "IsDataChanged"

    ''' <summary>
    ''' The DataChanged notification is raised on every call, even when the value does not
    ''' change. Only True is passed on to the row, so clearing a cell's flag never clears its
    ''' row's.
    ''' </summary>
    Friend Sub SetDataChanged(ByVal changed As Boolean)
        'This will generate a property changed notification for DataChanged.
        Me.NotifyPropChange(PropertyIds.DataChanged)

        If changed <> Me._dataChanged Then
            Me._dataChanged = changed
            If changed Then
                Dim owningRow As UltraGridRow = Me.Row
                If owningRow IsNot Nothing Then
                    owningRow.SetDataChanged(changed)
                End If
            End If
        End If
    End Sub

#End Region ' IsDataChanged

    ''' <summary>
    ''' Stores the text and repaints the cell at once.
    ''' </summary>
    Friend Sub SetDisplayText(ByVal displayText As String)
        Me._displayText = displayText
        Me.RefreshCell()
    End Sub

    ''' <summary>
    ''' Only reports whether the text resolves; the resolved text is thrown away.
    ''' </summary>
    Friend Function TryResolveText(ByVal searchText As String) As Boolean
        Dim text As String = searchText
        Dim resolvedText As String = Nothing
        Return Me.TryResolveValueText(text, resolvedText)
    End Function

    ''' <summary>
    ''' When the cell has text and a remembered value-list index, a search that is Nothing or
    ''' equal to the cell text reselects that index on the column's value list and returns the
    ''' cell text without searching. Otherwise the column searches its value list. An empty
    ''' result counts as not found, so only a non-empty resolved text returns True.
    ''' </summary>
    Friend Function TryResolveValueText(ByVal searchText As String, ByRef resolvedText As String) As Boolean
        resolvedText = Nothing
        Dim cellText As String = Me.Text

        If cellText IsNot Nothing Then
            If Me.LastValueListIndex >= 0 Then
                If searchText Is Nothing OrElse cellText.Equals(searchText) Then
                    Me.Column.ValueList.SelectedItemIndex = Me.LastValueListIndex
                    resolvedText = cellText
                    Return True
                End If

                resolvedText = Me.Column.FindValueListText(searchText)
            Else
                resolvedText = Me.Column.FindValueListText(searchText)
            End If
        Else
            resolvedText = Me.Column.FindValueListText(searchText)
        End If

        If resolvedText IsNot Nothing AndAlso Not String.Empty.Equals(resolvedText) Then
            Return True
        End If

        Return False
    End Function

#Region "CalculateCellValuesUnboundData"

    ''' <summary>
    ''' Always returns a tracker, creating one on first use; reading it is never Nothing but may
    ''' allocate.
    ''' </summary>
    Friend ReadOnly Property UnboundData() As ValueTracker
        Get
            If Me._unboundData IsNot Nothing Then
                Return Me._unboundData
            End If

            Me._unboundData = New ValueTracker()
            Return Me._unboundData
        End Get
    End Property

    ''' <summary>
    ''' Uses the private field, so it never creates a tracker, and it acts only for unbound
    ''' columns: the current value becomes the original.
    ''' </summary>
    Friend Sub CommitUnboundData()
        If Not Me._column.IsBound AndAlso Me._unboundData IsNot Nothing Then
            Me._unboundData.SaveCurrentAsOriginal()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no tracker exists, so it never creates one. The original value is put
    ''' back.
    ''' </summary>
    Friend Sub RejectUnboundData()
        If Me._unboundData IsNot Nothing Then
            Me._unboundData.RestoreOriginal()
        End If
    End Sub

#End Region ' CalculateCellValuesUnboundData

#End Region ' Methods.Internal

#Region "Properties"

#Region "Properties.Private/Internal"

#Region "DefaultSelectionStrategy"

    ''' <summary>
    ''' Cells use the band's cell selection strategy, the same one the Selected setter consults.
    ''' </summary>
    Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
        Get
            Return CType(Me.Band, UltraGridBandBase).SelectionStrategyCell
        End Get
    End Property

#End Region ' DefaultSelectionStrategy

#End Region ' Properties.Private/Interna

#End Region ' Properties

#Region "Methods"

#Region "Methods.Private/Internal"

#Region "SelectChildren"

    ''' <summary>
    ''' Adds directly to the selection's cell collection.
    ''' </summary>
    Friend Overrides Sub AddToSelection(ByVal selection As Infragistics.Win.UltraWinGrid.Selected)
        selection.Cells.InternalAdd(Me)
    End Sub

#End Region ' SelectChildren

#Region "UnSelectChildren"

    Friend Overrides Sub RemoveFromSelection(ByVal selection As Infragistics.Win.UltraWinGrid.Selected)
        selection.Cells.InternalRemove(Me)
    End Sub

#End Region ' UnSelectChildren

#Region "PropagateSelect"

    ''' <summary>
    ''' Copies only cells; other item kinds in the source are left for their own types.
    ''' </summary>
    Friend Overrides Sub CopySelection(ByVal source As Infragistics.Win.UltraWinGrid.Selected, ByVal target As Infragistics.Win.UltraWinGrid.Selected)
        If source.Cells IsNot Nothing Then
            For Each cell As UltraGridCell In source.Cells
                target.Cells.InternalAdd(cell)
            Next
        End If
    End Sub

#End Region ' PropagateSelect

#Region "HandleMultiSelect"

    ''' <summary>
    ''' Selects the rectangle between the pivot cell and this cell into selection. Nothing
    ''' happens when the pivot held by the active row scroll region is not a cell. Disabled
    ''' cells are left out. When clearPrevious is False, cells from initialSelection outside the
    ''' rectangle and the grid's selected columns are kept too.
    ''' </summary>
    Friend Overrides Sub ExtendSelection(ByRef selection As Infragistics.Win.UltraWinGrid.Selected, ByVal clearPrevious As Boolean, ByVal spanBands As Boolean, ByVal initialSelection As Infragistics.Win.UltraWinGrid.Selected)
        Dim pivotItem As GridItemBase = Me.Layout.Grid.ActiveRowScrollRegion.GetPivotItem()
        Dim pivotCell As UltraGridCell = TryCast(pivotItem, UltraGridCell)
        If pivotCell Is Nothing Then
            Return
        End If

        ' The rows run from this row to the pivot row and the headers from this column's
        ' header to the pivot column's header; spanBands lets either range cross bands.
        Dim rows As SelectedRowsCollection = Me.Row.GetRangeToPivotRow(spanBands)
        Dim headers As HeadersCollection = Me.Column.Header.GetRangeToHeader(spanBands, pivotCell.Column.Header)

        ' In snaking layouts the range follows reading order rather than forming a rectangle,
        ' so a separate routine builds it.
        If Me.Layout.Snaking Then
            Me.SelectSnakingCells(rows, headers, pivotCell, selection)
        Else
            For rowIndex As Integer = 0 To rows.Count - 1
                For headerIndex As Integer = 0 To headers.Count - 1
                    ' A row may have no cell for a header's column, for example across bands,
                    ' so missing cells are skipped along with disabled ones.
                    Dim cell As UltraGridCell = rows(rowIndex).Cells(headers(headerIndex).Column)
                    If cell IsNot Nothing AndAlso cell.ActivationResolved <> Infragistics.Win.UltraWinGrid.Activation.Disabled Then
                        selection.Cells.InternalAdd(cell)
                    End If
                Next
            Next
        End If

        headers = Nothing
        rows = Nothing

        ' Keeps earlier selected cells that fall outside the new rectangle, so extending a
        ' range does not drop an unrelated earlier selection. Cells inside the rectangle were
        ' already added above if enabled.
        If Not clearPrevious Then
            Dim rowPosition As Integer
            Dim thisRowPosition As Integer = Me.Row.ScrollPosition
            Dim pivotRowPosition As Integer = pivotCell.Row.ScrollPosition
            Dim columnPosition As Integer
            Dim thisColumnPosition As Integer = Me.Column.Header.VisiblePosition
            Dim pivotColumnPosition As Integer = pivotCell.Column.Header.VisiblePosition

            For Each selectedCell As UltraGridCell In initialSelection.Cells
                rowPosition = selectedCell.Row.ScrollPosition

                ' A cell whose row is outside the span between the pivot row and this row is
                ' kept without checking its column. For example, with the pivot at row 2 and
                ' this cell at row 5, a cell at row 7 is kept.
                If thisRowPosition > pivotRowPosition Then
                    If rowPosition < pivotRowPosition OrElse rowPosition > thisRowPosition Then
                        selection.Cells.InternalAdd(selectedCell)
                        Continue For
                    End If
                ElseIf rowPosition < thisRowPosition OrElse rowPosition > pivotRowPosition Then
                    selection.Cells.InternalAdd(selectedCell)
                    Continue For
                End If

                columnPosition = selectedCell.Column.Header.VisiblePosition
                ' For a cell within the row span, it is kept only if its column lies outside
                ' the column span. With the pivot in column 1 and this cell in column 3, a
                ' cell at row 3, column 0 is kept, while one at row 3, column 2 is part of the
                ' rectangle already.
                If thisColumnPosition > pivotColumnPosition Then
                    If columnPosition < pivotColumnPosition OrElse columnPosition > thisColumnPosition Then
                        selection.Cells.InternalAdd(selectedCell)
                    End If
                ElseIf columnPosition < thisColumnPosition OrElse columnPosition > pivotColumnPosition Then
                    selection.Cells.InternalAdd(selectedCell)
                End If
            Next

            Dim grid As UltraGrid = TryCast(Me.Layout.Grid, UltraGrid)
            If grid IsNot Nothing Then
                ' Column selections made earlier are carried into the new selection unchanged.
                For Each header As ColumnHeader In grid.Selected.Columns
                    selection.Columns.InternalAdd(header)
                Next
            End If
        End If
    End Sub

#End Region ' HandleMultiSelect

#End Region ' Methods.Private/Internal

#End Region ' Methods

#Region "Properties"

#Region "Properties.Public"
    ''' <summary>
    ''' The cell stores no row of its own; it always reports the row of the collection it
    ''' belongs to.
    ''' </summary>
    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return CType(Me.PrimaryCollection, Infragistics.Win.UltraWinGrid.CellsCollection).Row
        End Get
    End Property

    ''' <summary>
    ''' Fixed at construction.
    ''' </summary>
    Public ReadOnly Property Column() As UltraGridColumn
        Get
            Return Me._column
        End Get
    End Property
#End Region ' Properties.Public

#End Region ' Properties

#Region "Methods"

#Region "Methods.Private/Internal"
#Region "GetParentBase"

    ''' <summary>
    ''' The owning row, as used by the base class.
    ''' </summary>
    Friend Overrides Function GetOwningRow() As Infragistics.Win.UltraWinGrid.UltraGridRow
        Return Me.Row
    End Function

#End Region ' GetParentBase

#Region "GetAssociatedColumn"
    ''' <summary>
    ''' The owning column, as used by the base class.
    ''' </summary>
    Friend Overrides Function GetOwningColumn() As Infragistics.Win.UltraWinGrid.UltraGridColumn
        Return Me._column
    End Function
#End Region ' GetAssociatedColumn
#End Region ' Methods.Private/Internal

#Region "SetSelectedHelper"

    ''' <summary>
    ''' The only place this class writes the selection flag. It notifies listeners and redraws
    ''' the cell only when the state really changes.
    ''' </summary>
    Friend Overrides Sub SetSelectedState(ByVal isSelected As Boolean)
        If Me.selectedValue <> isSelected Then
            Me.selectedValue = isSelected
            Me.NotifyPropChange(PropertyIds.Selected, Nothing)
            Me.InvalidateItem(True)
        End If
    End Sub

#End Region ' SetSelectedHelper
#End Region ' Methods

#Region "Methods.Snaking"

#Region "SelectSnakingChildren"

    ''' <summary>
    ''' In a snaking layout a range selection follows reading order. With the pivot and this
    ''' cell in the same row, only the cells of the header span in that row are selected.
    ''' Otherwise part of the pivot row, part of this row and every row between are selected.
    ''' </summary>
    Friend Sub SelectSnakingCells(ByVal rows As SelectedRowsCollection, ByVal headers As HeadersCollection, ByVal pivotCell As UltraGridCell, ByRef selection As Infragistics.Win.UltraWinGrid.Selected)
        Dim thisRowIndex As Integer = Me.Row.Index
        Dim pivotRowIndex As Integer = pivotCell.Row.Index

        If Me.Row Is pivotCell.Row Then
            For headerIndex As Integer = 0 To headers.Count - 1
                selection.Cells.InternalAdd(Me.Row.Cells(headers(headerIndex).Column))
            Next
            Return
        End If

        Dim forward As Boolean
        ' Direction comes from row indexes within the same collection, otherwise from the
        ' indexes of the parent rows. Forward means this cell comes after the pivot.
        If Me.Row.ParentCollection Is pivotCell.Row.ParentCollection Then
            forward = thisRowIndex > pivotRowIndex
        Else
            forward = Me.Row.ParentRow.Index > pivotCell.Row.ParentRow.Index
        End If

        ' Moving forward, the pivot row contributes its cells from the pivot to the end and
        ' this row its cells from the start up to this cell; backward is the mirror. For
        ' example, with the pivot at column position 3 of row 2 and this cell at position 1 of
        ' row 4, row 2 gives positions 3 onward and row 4 gives positions 0 and 1.
        Dim pivotCells As UltraGridCell() = Me.GetAdjacentCells(forward, pivotCell)
        Dim thisCells As UltraGridCell() = Me.GetAdjacentCells(Not forward, Me)
        selection.Cells.InternalAddRange(pivotCells)
        selection.Cells.InternalAddRange(thisCells)

        ' Rows between the two ends are selected whole; the two end rows were handled above.
        For rowIndex As Integer = 0 To rows.Count - 1
            If rows(rowIndex) IsNot Me.Row AndAlso rows(rowIndex) IsNot pivotCell.Row Then
                selection.Cells.InternalAddRange(CType(rows(rowIndex).Cells.All, Object()))
            End If
        Next
    End Sub

#End Region ' SelectSnakingChildren

#Region "GetCellsForSnaking"

    ''' <summary>
    ''' Collects cells of a row by visible header position. A Nothing cell means this cell. With
    ''' toEnd True the result runs from the cell's position to the last header, otherwise from
    ''' position 0 to the cell's position, and both include the cell itself. With 5 headers and
    ''' position 2, both directions return 3 cells (positions 2 to 4, or 0 to 2).
    ''' </summary>
    Friend Function GetAdjacentCells(ByVal toEnd As Boolean, ByVal cell As UltraGridCell) As UltraGridCell()
        If cell Is Nothing Then
            cell = Me
        End If

        Dim position As Integer = cell.Column.Header.VisiblePosition

        If toEnd Then
            Dim headerCount As Integer = cell.Band.OrderedColumnHeaders.Count
            ' A VB array bound is the highest index, so this bound gives headerCount -
            ' position elements, one for each header from the cell's position on.
            Dim trailingCells(headerCount - position - 1) As UltraGridCell
            Dim cellIndex As Integer = 0
            Dim headerIndex As Integer = position
            While headerIndex < headerCount
                Dim col As UltraGridColumn = cell.Band.OrderedColumnHeaders(headerIndex).Column
                trailingCells(cellIndex) = cell.Row.Cells(col)
                headerIndex += 1
                cellIndex += 1
            End While
            Return trailingCells
        End If

        ' A bound of position gives position + 1 elements, covering positions 0 through the
        ' cell's own.
        Dim leadingCells(position) As UltraGridCell
        For headerIndex As Integer = 0 To position
            Dim col As UltraGridColumn = cell.Band.OrderedColumnHeaders(headerIndex).Column
            leadingCells(headerIndex) = cell.Row.Cells(col)
        Next
        Return leadingCells
    End Function

#End Region ' GetCellsForSnaking

#End Region ' Methods.Snaking

End Class
