' Stands in for the grid's drop-down base (UltraDropDownBase) as far as UltraCombo needs it: a grid
' whose rows form a value list (display and value members) shown in a drop-down window; plus
' UltraDropDown, the combo's element, text box and drop-down display control.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public MustInherit Class UltraDropDownBase
    Inherits UltraGridBase
    Implements IValueList

    Private _displayMember As String = String.Empty
    Private _valueMember As String = String.Empty
    Private _owner As IValueListOwner
    Private _droppedDown As Boolean
    Private _maxDropDownItems As Integer = 8

    Public Property DisplayMember() As String
        Get
            Return Me._displayMember
        End Get
        Set(ByVal value As String)
            Me._displayMember = If(value, String.Empty)
        End Set
    End Property

    Public Property ValueMember() As String
        Get
            Return Me._valueMember
        End Get
        Set(ByVal value As String)
            Me._valueMember = If(value, String.Empty)
        End Set
    End Property

    Public Property MaxDropDownItems() As Integer
        Get
            Return Me._maxDropDownItems
        End Get
        Set(ByVal value As Integer)
            Me._maxDropDownItems = Math.Max(1, value)
        End Set
    End Property

    ' Without a display member the value member shows; without either, the first column.
    Friend Sub SetDefaultMemberHelper()
        Dim columns As ColumnsCollection = If(Me.DisplayLayout.Bands.Count > 0, Me.DisplayLayout.Bands(0).Columns, Nothing)
        If columns Is Nothing OrElse columns.Count = 0 Then Return
        If Me._valueMember.Length = 0 AndAlso Me._displayMember.Length > 0 Then Me._valueMember = Me._displayMember
        If Me._displayMember.Length = 0 Then Me._displayMember = If(Me._valueMember.Length > 0, Me._valueMember, columns(0).Key)
        If Me._valueMember.Length = 0 Then Me._valueMember = Me._displayMember
    End Sub

    Friend ReadOnly Property DisplayMemberResolved() As String
        Get
            Me.SetDefaultMemberHelper()
            Return Me._displayMember
        End Get
    End Property

    Friend ReadOnly Property ValueMemberResolved() As String
        Get
            Me.SetDefaultMemberHelper()
            Return Me._valueMember
        End Get
    End Property

    Public ReadOnly Property IsDroppedDown() As Boolean Implements IValueList.IsDroppedDown
        Get
            Return Me._droppedDown
        End Get
    End Property

    Protected MustOverride Sub FireAfterCloseUp()
    Protected MustOverride Sub FireAfterDropDown()
    Protected MustOverride Function FireBeforeDropDown() As Boolean
    Protected MustOverride Sub FireRowSelected(ByVal e As RowSelectedEventArgs)

    Friend Overrides Function SetActiveRow(ByVal row As UltraGridRow, ByVal scrollIntoView As Boolean) As Boolean
        Dim previous As UltraGridRow = Me.ActiveRow
        Dim refused As Boolean = MyBase.SetActiveRow(row, scrollIntoView)
        If Not refused AndAlso Me.ActiveRow IsNot previous Then Me.FireRowSelected(New RowSelectedEventArgs(Me, Me.ActiveRow))
        Return refused
    End Function

    Protected Friend Overrides Function GetCurrentState() As Long
        Return 0
    End Function

    ' Changes of the control's sub-objects (appearances, layout) pass through here.
    Protected Sub SubObjectPropChangeHandler(ByVal propChange As PropChangeInfo)
        Me.OnBasePropChanged(propChange)
    End Sub

    Protected Overridable Sub OnBasePropChanged(ByVal propChange As PropChangeInfo)
        Me.Invalidate()
    End Sub

    ' Moves the focus on from the control, as Tab does.
    Friend Sub SetFocusToNextControl(ByVal forward As Boolean)
        Dim form As Control = Me.FindForm()
        If form IsNot Nothing Then form.SelectNextControl(Me, forward, True, True, True)
    End Sub

#Region "IValueList"
    Private Function RowAt(ByVal index As Integer) As UltraGridRow
        If index < 0 OrElse index >= Me.Rows.Count Then Return Nothing
        Return Me.Rows(index)
    End Function

    Private Function Activate(ByVal owner As IValueListOwner) As Boolean Implements IValueList.Activate
        Me._owner = owner
        Return True
    End Function

    Private Sub DeActivate(ByVal owner As IValueListOwner) Implements IValueList.DeActivate
        If Me._droppedDown Then Me.CloseUp()
        If Me._owner Is owner Then Me._owner = Nothing
    End Sub

    ' Shows the rows in a drop-down window under the rectangle, the row at the index active.
    Private Function DropDown(ByVal rect As Rectangle, ByVal index As Integer, ByVal text As String) As Boolean Implements IValueList.DropDown
        If Me._droppedDown OrElse Me.FireBeforeDropDown() Then Return False
        Dim display As Control = Me.ControlForGridDisplay
        Dim rowHeight As Integer = If(Me.DisplayLayout.Bands.Count > 0, Me.DisplayLayout.BandZero.RowHeightResolved, Me.Font.Height + 4)
        Dim header As Integer = If(Me.DisplayLayout.Bands.Count > 0, Me.DisplayLayout.BandZero.HeaderAreaHeight, 0)
        Dim size As New Size(Math.Max(rect.Width, 50), header + rowHeight * Math.Max(1, Math.Min(Me._maxDropDownItems, Me.Rows.VisibleRowCount)) + 4)
        Me._droppedDown = True
        DropDownManager.DropDown(Me, display, Nothing, AddressOf Me.OnDropDownClosed, rect, size, New Point(rect.Left, rect.Bottom), False)
        Dim row As UltraGridRow = Me.RowAt(index)
        If row IsNot Nothing Then
            Me.ActiveRow = row
            Me.ActiveRowScrollRegion.ScrollRowIntoView(row)
        End If
        Me.FireAfterDropDown()
        Return True
    End Function

    Private Sub OnDropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        If Not Me._droppedDown Then Return
        Me._droppedDown = False
        If Me._owner IsNot Nothing Then Me._owner.OnCloseUp()
        Me.FireAfterCloseUp()
    End Sub

    Private Sub CloseUp() Implements IValueList.CloseUp
        If Not Me._droppedDown Then Return
        DropDownManager.CloseDropDown(Me)
        Me.OnDropDownClosed(Me, EventArgs.Empty)
    End Sub

    Private Property SelectedItemIndex() As Integer Implements IValueList.SelectedItemIndex
        Get
            Dim row As UltraGridRow = Me.ActiveRow
            Return If(row Is Nothing, -1, row.Index)
        End Get
        Set(ByVal value As Integer)
            Me.ActiveRow = Me.RowAt(value)
        End Set
    End Property

    Private ReadOnly Property ItemCount() As Integer Implements IValueList.ItemCount
        Get
            Return Me.Rows.Count
        End Get
    End Property

    Private Function GetText(ByVal index As Integer) As String Implements IValueList.GetText
        Dim row As UltraGridRow = Me.RowAt(index)
        If row Is Nothing Then Return Nothing
        Return row.Cells(Me.DisplayMemberResolved).Text
    End Function

    ' The display text of the row whose value is the data value; index gets the row's index.
    Private Function GetText(ByVal dataValue As Object, ByRef index As Integer) As String Implements IValueList.GetText
        index = -1
        If Me.ValueMemberResolved.Length = 0 Then Return Nothing
        For i As Integer = 0 To Me.Rows.Count - 1
            If Object.Equals(Me.Rows(i).Cells(Me.ValueMemberResolved).Value, dataValue) Then
                index = i
                Return Me.GetText(i)
            End If
        Next
        Return Nothing
    End Function

    Private Function GetValue(ByVal index As Integer) As Object Implements IValueList.GetValue
        Dim row As UltraGridRow = Me.RowAt(index)
        If row Is Nothing Then Return Nothing
        Return row.Cells(Me.ValueMemberResolved).Value
    End Function

    Private Function GetValue(ByVal text As String, ByRef index As Integer) As Object Implements IValueList.GetValue
        Return Me.GetValue(text, index, 0, False)
    End Function

    ' The value of the first row from startIndex whose display text is (or, partial, starts with) the text.
    Private Function GetValue(ByVal text As String, ByRef index As Integer, ByVal startIndex As Integer, ByVal partialMatch As Boolean) As Object Implements IValueList.GetValue
        index = -1
        If text Is Nothing OrElse Me.DisplayMemberResolved.Length = 0 Then Return Nothing
        For i As Integer = Math.Max(0, startIndex) To Me.Rows.Count - 1
            Dim itemText As String = If(Me.GetText(i), String.Empty)
            Dim match As Boolean = If(partialMatch, itemText.StartsWith(text, StringComparison.CurrentCultureIgnoreCase), String.Compare(itemText, text, StringComparison.CurrentCultureIgnoreCase) = 0)
            If match Then
                index = i
                Return Me.GetValue(i)
            End If
        Next
        Return Nothing
    End Function
#End Region
End Class

' A drop-down grid a column's value list can use.
Public Class UltraDropDown
    Inherits UltraDropDownBase

    Private _eventManager As DropDownEventManager
    Private _keyActionMappings As ComboKeyActionMappings

    Public Event RowSelected As RowSelectedEventHandler
    Public Event AfterDropDown As EventHandler
    Public Event AfterCloseUp As EventHandler
    Public Event BeforeDropDown As CancelEventHandler

    Public ReadOnly Property EventManager() As DropDownEventManager
        Get
            If Me._eventManager Is Nothing Then Me._eventManager = New DropDownEventManager(Me)
            Return Me._eventManager
        End Get
    End Property

    Protected Overrides Sub FireAfterCloseUp()
        RaiseEvent AfterCloseUp(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub FireAfterDropDown()
        RaiseEvent AfterDropDown(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Function FireBeforeDropDown() As Boolean
        Dim e As New CancelEventArgs()
        RaiseEvent BeforeDropDown(Me, e)
        Return e.Cancel
    End Function

    Protected Overrides Sub FireRowSelected(ByVal e As RowSelectedEventArgs)
        If Not Me.EventManager.AllEventsEnabled OrElse Not Me.EventManager.IsEventEnabled(DropDownEventIds.RowSelected) Then Return
        Me.EventManager.BeginEvent(DropDownEventIds.RowSelected)
        Try
            RaiseEvent RowSelected(Me, e)
        Finally
            Me.EventManager.EndEvent(DropDownEventIds.RowSelected)
        End Try
    End Sub

    Protected Friend Overrides Function GetKeyActionMappings() As KeyActionMappingsBase
        If Me._keyActionMappings Is Nothing Then Me._keyActionMappings = New ComboKeyActionMappings()
        Return Me._keyActionMappings
    End Function

    Protected Friend Overrides Function PerformKeyAction(ByVal actionCode As [Enum], ByVal shiftKeyDown As Boolean, ByVal ctlKeyDown As Boolean) As Boolean
        Dim item As GridItemBase = Me.DisplayLayout.GetItemFromDirection(CType(actionCode, UltraGridAction), shiftKeyDown, ctlKeyDown)
        Return item IsNot Nothing AndAlso Not item.TryActivate()
    End Function

    Protected Friend Overrides Function IsEventInProgress(ByVal eventId As [Enum]) As Boolean
        Return Me.EventManager.InProgress(CType(eventId, DropDownEventIds))
    End Function

    Protected Friend Overrides ReadOnly Property InInitializeLayout() As Boolean
        Get
            Return Me.EventManager.InProgress(DropDownEventIds.InitializeLayout)
        End Get
    End Property
End Class

' The combo's own element: its text (or text box area) and its drop-down button.
Public Class UltraComboUIElement
    Inherits ControlUIElementBase

    Private _combo As UltraCombo
    Private _textElement As TextUIElement
    Private _button As DropDownButtonUIElement

    Friend Sub New(ByVal combo As UltraCombo)
        MyBase.New(combo, combo)
        Me._combo = combo
    End Sub

    Public ReadOnly Property Combo() As UltraCombo
        Get
            Return Me._combo
        End Get
    End Property

    Public ReadOnly Property TextElement() As TextUIElement
        Get
            Me.VerifyChildElements()
            Return Me._textElement
        End Get
    End Property

    Public ReadOnly Property DropDownButtonElement() As DropDownButtonUIElement
        Get
            Me.VerifyChildElements()
            Return Me._button
        End Get
    End Property

    Public Overrides ReadOnly Property BorderStyle() As UIElementBorderStyle
        Get
            Return If(Me._combo.BorderStyle = UIElementBorderStyle.Default, UIElementBorderStyle.Solid, Me._combo.BorderStyle)
        End Get
    End Property

    Protected Overrides Sub InitAppearance(ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Me._combo.ResolveAppearance(appearance, requestedProps)
        MyBase.InitAppearance(appearance, requestedProps)
    End Sub

    Protected Overrides Sub PositionChildElements()
        Dim rect As Rectangle = Me.RectInsideBorders
        If Me._button Is Nothing Then
            Me._button = New DropDownButtonUIElement(Me)
            AddHandler Me._button.ElementClick, AddressOf Me.OnButtonClick
        End If
        If Me._textElement Is Nothing Then Me._textElement = New TextUIElement(Me, Nothing)
        Dim buttonWidth As Integer = Math.Min(SystemInformation.VerticalScrollBarWidth, rect.Width)
        Me._button.Rect = New Rectangle(rect.Right - buttonWidth, rect.Y, buttonWidth, rect.Height)
        Me._textElement.Rect = New Rectangle(rect.X, rect.Y, rect.Width - buttonWidth, rect.Height)
        Me._textElement.Text = If(Me._combo.DropDownStyle = UltraComboStyle.DropDownList, Me._combo.Text, Nothing)
        Me.ChildElements.Clear()
        Me.ChildElements.Add(Me._textElement)
        Me.ChildElements.Add(Me._button)
    End Sub

    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As UIElementEventArgs)
        Me._combo.ToggleDropdown()
    End Sub
End Class

' The text box an editable combo types into; typing picks the row whose text it is.
Public Class ComboTextBox
    Inherits TextBox

    Private _combo As UltraCombo
    Private _inAutoEdit As Boolean
    Private _settingText As Boolean

    Friend Sub New(ByVal combo As UltraCombo)
        Me._combo = combo
        Me.BorderStyle = Windows.Forms.BorderStyle.None
    End Sub

    Friend ReadOnly Property InAutoEdit() As Boolean
        Get
            Return Me._inAutoEdit
        End Get
    End Property

    Friend ReadOnly Property InAutoEditMode() As Boolean
        Get
            Return Me._inAutoEdit AndAlso Me.Focused
        End Get
    End Property

    ' Shows the text without treating it as typed.
    Friend Sub SetText(ByVal text As String)
        If Me.Text = text Then Return
        Me._settingText = True
        Try
            Me.Text = text
        Finally
            Me._settingText = False
        End Try
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Me._settingText Then Return
        Me._inAutoEdit = True
        Try
            If Me._combo.AutoEdit Then
                Dim typed As String = Me.Text
                Dim found As String = Me._combo.SelectItemByText(typed)
                If found IsNot Nothing AndAlso found.Length > typed.Length Then
                    Me.SetText(found)
                    Me.Select(typed.Length, found.Length - typed.Length)
                End If
            End If
            Me._combo.Text = Me.Text
        Finally
            Me._inAutoEdit = False
        End Try
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Dim key As Keys = keyData And Keys.KeyCode
        If key = Keys.Up OrElse key = Keys.Down Then Return True
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Dim key As Keys = e.KeyCode
        If key = Keys.Up OrElse key = Keys.Down OrElse key = Keys.PageUp OrElse key = Keys.PageDown OrElse key = Keys.F4 OrElse key = Keys.Escape OrElse key = Keys.Enter Then
            Me._combo.ProcessTextBoxKey(e)
            If e.Handled Then Return
        End If
        MyBase.OnKeyDown(e)
    End Sub
End Class

' The window the combo's rows are painted in while it is dropped down.
Public Class ComboDisplayControl
    Inherits Control

    Private _combo As UltraCombo

    Friend Sub New(ByVal combo As UltraCombo)
        Me._combo = combo
        Me.SetStyle(ControlStyles.Selectable, False)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.Visible = False
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Me._combo.DisplayLayout.UIElement.Draw(e.Graphics, e.ClipRectangle, False, True)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Me._combo.DisplayLayout.UIElement.Rect = Me.ClientRectangle
        Me._combo.DisplayLayout.DirtyGridElement(True)
        Me.Invalidate()
    End Sub

    ' A click on a row picks it and closes the list.
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim element As UIElement = Me._combo.DisplayLayout.UIElement.ElementFromPoint(e.Location)
        Dim row As UltraGridRow = If(element Is Nothing, Nothing, CType(element.GetContext(GetType(UltraGridRow), True), UltraGridRow))
        If row Is Nothing Then Return
        Me._combo.ActiveRow = row
        Me._combo.OnRowPicked()
    End Sub
End Class
