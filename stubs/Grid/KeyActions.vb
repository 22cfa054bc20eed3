' Stands in for the grid's and the combo's key action mappings: which key does which action in
' which state.
Imports System.Windows.Forms

Public Class GridKeyActionMapping
    Inherits KeyActionMappingBase

    Public Sub New(ByVal keyCode As Keys, ByVal actionCode As UltraGridAction, ByVal stateDisallowed As UltraGridState, ByVal stateRequired As UltraGridState, ByVal specialKeysDisallowed As SpecialKeys, ByVal specialKeysRequired As SpecialKeys)
        MyBase.New(keyCode, actionCode, CLng(stateDisallowed), CLng(stateRequired), specialKeysDisallowed, specialKeysRequired)
    End Sub

    Public Shadows Property ActionCode() As UltraGridAction
        Get
            Return CType(MyBase.ActionCode, UltraGridAction)
        End Get
        Set(ByVal value As UltraGridAction)
            MyBase.ActionCode = value
        End Set
    End Property

    Public Shadows Property StateDisallowed() As UltraGridState
        Get
            Return CType(MyBase.StateDisallowed, UltraGridState)
        End Get
        Set(ByVal value As UltraGridState)
            MyBase.StateDisallowed = CLng(value)
        End Set
    End Property

    Public Shadows Property StateRequired() As UltraGridState
        Get
            Return CType(MyBase.StateRequired, UltraGridState)
        End Get
        Set(ByVal value As UltraGridState)
            MyBase.StateRequired = CLng(value)
        End Set
    End Property
End Class

Public Class GridKeyActionMappings
    Inherits KeyActionMappingsBase

    Public Sub New()
        MyBase.New(30)
    End Sub

    ' The grid's default keys: arrows, Tab and Enter move between rows and cells, F2 toggles
    ' editing, Escape cancels it, Delete deletes the selected rows.
    Public Overrides Sub LoadDefaultMappings()
        Const none As SpecialKeys = SpecialKeys.None
        Dim mappings As GridKeyActionMapping() = { _
            New GridKeyActionMapping(Keys.Up, UltraGridAction.AboveCell, UltraGridState.InEdit, UltraGridState.Cell, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.Up, UltraGridAction.PrevRow, UltraGridState.InEdit Or UltraGridState.Cell, UltraGridState.Row, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.Down, UltraGridAction.BelowCell, UltraGridState.InEdit, UltraGridState.Cell, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.Down, UltraGridAction.NextRow, UltraGridState.InEdit Or UltraGridState.Cell, 0, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.Right, UltraGridAction.NextCell, UltraGridState.InEdit, UltraGridState.Cell, SpecialKeys.AltCtrl, none), _
            New GridKeyActionMapping(Keys.Left, UltraGridAction.PrevCell, UltraGridState.InEdit, UltraGridState.Cell, SpecialKeys.AltCtrl, none), _
            New GridKeyActionMapping(Keys.Tab, UltraGridAction.NextCell, 0, UltraGridState.Cell, SpecialKeys.All, none), _
            New GridKeyActionMapping(Keys.Tab, UltraGridAction.PrevCell, 0, UltraGridState.Cell, SpecialKeys.AltCtrl, SpecialKeys.Shift), _
            New GridKeyActionMapping(Keys.Home, UltraGridAction.FirstRowInGrid, UltraGridState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl), _
            New GridKeyActionMapping(Keys.End, UltraGridAction.LastRowInGrid, UltraGridState.InEdit, 0, SpecialKeys.Alt, SpecialKeys.Ctrl), _
            New GridKeyActionMapping(Keys.PageDown, UltraGridAction.PageDownRow, UltraGridState.InEdit, 0, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.PageUp, UltraGridAction.PageUpRow, UltraGridState.InEdit, 0, SpecialKeys.Alt, none), _
            New GridKeyActionMapping(Keys.F2, UltraGridAction.ToggleEditMode, 0, UltraGridState.Cell, SpecialKeys.All, none), _
            New GridKeyActionMapping(Keys.Escape, UltraGridAction.UndoCell, 0, UltraGridState.InEdit, SpecialKeys.All, none), _
            New GridKeyActionMapping(Keys.Delete, UltraGridAction.DeleteRows, UltraGridState.InEdit Or UltraGridState.Cell, UltraGridState.Row, SpecialKeys.All, none)}
        For Each mapping As GridKeyActionMapping In mappings
            Me.Add(mapping)
        Next
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As GridKeyActionMapping
        Get
            Me.VerifyMappingsAreLoaded()
            Return CType(Me.List(index), GridKeyActionMapping)
        End Get
    End Property

    ' Enumerates a copy of the mappings, so mappings may be added while enumerating.
    Public Shadows Function GetEnumerator() As IEnumerator
        Me.VerifyMappingsAreLoaded()
        Return Me.List.ToArray().GetEnumerator()
    End Function
End Class

Public Class ComboKeyActionMapping
    Inherits KeyActionMappingBase

    Public Sub New(ByVal keyCode As Keys, ByVal actionCode As UltraComboAction, ByVal stateDisallowed As UltraComboState, ByVal stateRequired As UltraComboState, ByVal specialKeysDisallowed As SpecialKeys, ByVal specialKeysRequired As SpecialKeys)
        MyBase.New(keyCode, actionCode, CLng(stateDisallowed), CLng(stateRequired), specialKeysDisallowed, specialKeysRequired)
    End Sub
End Class

Public Class ComboKeyActionMappings
    Inherits KeyActionMappingsBase

    Public Sub New()
        MyBase.New(12)
    End Sub

    ' Alt+Down and F4 open and close the list; the arrows and page keys move the selection.
    Public Overrides Sub LoadDefaultMappings()
        Const none As SpecialKeys = SpecialKeys.None
        Me.Add(New ComboKeyActionMapping(Keys.F4, UltraComboAction.ToggleDropdown, 0, 0, SpecialKeys.All, none))
        Me.Add(New ComboKeyActionMapping(Keys.Down, UltraComboAction.ToggleDropdown, 0, 0, SpecialKeys.ShiftCtrl, SpecialKeys.Alt))
        Me.Add(New ComboKeyActionMapping(Keys.Up, UltraComboAction.ToggleDropdown, 0, 0, SpecialKeys.ShiftCtrl, SpecialKeys.Alt))
        Me.Add(New ComboKeyActionMapping(Keys.Escape, UltraComboAction.CloseDropdown, 0, UltraComboState.IsDroppedDown, SpecialKeys.All, none))
        Me.Add(New ComboKeyActionMapping(Keys.Enter, UltraComboAction.CloseDropdown, 0, UltraComboState.IsDroppedDown, SpecialKeys.All, none))
        Me.Add(New ComboKeyActionMapping(Keys.Down, UltraComboAction.NextRow, 0, 0, SpecialKeys.Alt, none))
        Me.Add(New ComboKeyActionMapping(Keys.Up, UltraComboAction.PrevRow, 0, 0, SpecialKeys.Alt, none))
        Me.Add(New ComboKeyActionMapping(Keys.PageDown, UltraComboAction.PageDown, 0, 0, SpecialKeys.Alt, none))
        Me.Add(New ComboKeyActionMapping(Keys.PageUp, UltraComboAction.PageUp, 0, 0, SpecialKeys.Alt, none))
        Me.Add(New ComboKeyActionMapping(Keys.Home, UltraComboAction.FirstRow, UltraComboState.Editable, 0, SpecialKeys.Alt, none))
        Me.Add(New ComboKeyActionMapping(Keys.End, UltraComboAction.LastRow, UltraComboState.Editable, 0, SpecialKeys.Alt, none))
    End Sub

    ' Loads one mapping for every action, so every action is allowed in every state.
    Friend Sub InitializeKeyActionMappingsToAllActions()
        Me.Clear()
        For Each action As UltraComboAction In [Enum].GetValues(GetType(UltraComboAction))
            Me.Add(New ComboKeyActionMapping(Keys.None, action, 0, 0, SpecialKeys.None, SpecialKeys.None))
        Next
    End Sub

    Public Shadows Function IsActionAllowed(ByVal actionCode As UltraComboAction, ByVal currentState As UltraComboState) As Boolean
        Return MyBase.IsActionAllowed(actionCode, CLng(currentState))
    End Function
End Class
