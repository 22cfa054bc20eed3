''' <summary>
''' Tracks, for each grid event id, whether the event is enabled and whether it is being raised,
''' by passing the enum values to the base as integers. Beyond single events, it can enable or
''' test whole groups: all events, the before group or the after group.
''' </summary>
Public Class GridEventManager
    Inherits Infragistics.Shared.EventManagerBase

    Private m_grid As UltraGrid

    ''' <summary>
    ''' Built on first use by the index properties below, then shared by every instance, because
    ''' the lists do not depend on the grid.
    ''' </summary>
    Private Shared s_beforeEventIndexes As Integer() = Nothing
    Private Shared s_afterEventIndexes As Integer() = Nothing

    Public Sub New(ByVal grid As UltraGrid)
        MyBase.New(74)
        m_grid = grid
    End Sub

    Friend ReadOnly Property Grid() As UltraGrid
        Get
            Return m_grid
        End Get
    End Property

    ''' <summary>
    ''' The base keeps a count per id: BeginEvent increments it and EndEvent decrements it. A
    ''' nested raise of the same event therefore stays in progress until every raise has ended.
    ''' </summary>
    Public Overloads Function InProgress(ByVal eventid As GridEventIds) As Boolean
        Return MyBase.InProgress(CInt(eventid))
    End Function

    Public Overloads Function IsEnabled(ByVal eventid As GridEventIds) As Boolean
        Return MyBase.IsEnabled(CInt(eventid))
    End Function

    Public Overloads Sub SetEnabled(ByVal eventid As GridEventIds, ByVal enabled As Boolean)
        MyBase.SetEnabled(CInt(eventid), enabled)
    End Sub

    ''' <summary>
    ''' AllEvents reads the base's single all-events flag. The before and after groups are
    ''' checked through their index lists, and any other group value gives False.
    ''' </summary>
    Public Overloads Function IsEnabled(ByVal group As EventGroups) As Boolean
        Select Case group
            Case EventGroups.AllEvents
                Return MyBase.AllEventsEnabled
            Case EventGroups.BeforeEvents
                Return MyBase.IsEnabled(BeforeEventIndexes)
            Case EventGroups.AfterEvents
                Return MyBase.IsEnabled(AfterEventIndexes)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' An unrecognised group value changes nothing.
    ''' </summary>
    Public Overloads Sub SetEnabled(ByVal group As EventGroups, ByVal enabled As Boolean)
        Select Case group
            Case EventGroups.AllEvents
                MyBase.AllEventsEnabled = enabled
            Case EventGroups.BeforeEvents
                MyBase.SetEnabled(BeforeEventIndexes, enabled)
            Case EventGroups.AfterEvents
                MyBase.SetEnabled(AfterEventIndexes, enabled)
            Case Else
                Return
        End Select
    End Sub

    ''' <summary>
    ''' The after group is ids 2 through 23. Ids 0, 1 and anything from 53 up belong to neither
    ''' group, so only AllEvents reaches them.
    ''' </summary>
    Private ReadOnly Property AfterEventIndexes() As Integer()
        Get
            If s_afterEventIndexes Is Nothing Then
                s_afterEventIndexes = New Integer() {2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23}
            End If
            Return s_afterEventIndexes
        End Get
    End Property

    ''' <summary>
    ''' The before group is ids 24 through 52; it shares no id with the after group.
    ''' </summary>
    Private ReadOnly Property BeforeEventIndexes() As Integer()
        Get
            If s_beforeEventIndexes Is Nothing Then
                s_beforeEventIndexes = New Integer() {24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 43, 44, 45, 46, 47, 48, 49, 50, 51, 52}
            End If
            Return s_beforeEventIndexes
        End Get
    End Property

    ''' <summary>
    ''' Must be paired with EndEvent for the same id, or that id stays counted as in progress.
    ''' </summary>
    Friend Sub BeginEvent(ByVal eventid As GridEventIds)
        MyBase.IncrementInProgress(CInt(eventid))
    End Sub

    Friend Sub EndEvent(ByVal eventid As GridEventIds)
        MyBase.DecrementInProgress(CInt(eventid))
    End Sub

    ''' <summary>
    ''' Internal alias that routes the typed id through IsEnabled into the base's integer form.
    ''' </summary>
    Friend Function IsEventEnabled(ByVal eventid As GridEventIds) As Boolean
        Return IsEnabled(eventid)
    End Function

End Class

''' <summary>
''' Gives the dropdown control the same per-event enabling and in-progress counting, keyed by
''' its own id enum. It has no group overloads.
''' </summary>
Public Class DropDownEventManager
    Inherits Infragistics.Shared.EventManagerBase

    Private m_dropDown As UltraDropDown

    Public Sub New(ByVal dropDown As UltraDropDown)
        MyBase.New(9)
        m_dropDown = dropDown
    End Sub

    ''' <summary>
    ''' Each call undoes one BeginEvent for the same id, lowering its in-progress count by one.
    ''' </summary>
    Friend Sub EndEvent(ByVal eventid As DropDownEventIds)
        MyBase.DecrementInProgress(CInt(eventid))
    End Sub

    Friend Sub BeginEvent(ByVal eventid As DropDownEventIds)
        MyBase.IncrementInProgress(CInt(eventid))
    End Sub

    Public Overloads Function InProgress(ByVal eventid As DropDownEventIds) As Boolean
        Return MyBase.InProgress(CInt(eventid))
    End Function

    Friend Function IsEventEnabled(ByVal eventid As DropDownEventIds) As Boolean
        Return IsEnabled(eventid)
    End Function

    Public Overloads Function IsEnabled(ByVal eventid As DropDownEventIds) As Boolean
        Return MyBase.IsEnabled(CInt(eventid))
    End Function

    Public Overloads Sub SetEnabled(ByVal eventid As DropDownEventIds, ByVal enabled As Boolean)
        MyBase.SetEnabled(CInt(eventid), enabled)
    End Sub

End Class

''' <summary>
''' Combo counterpart of DropDownEventManager, keyed by combo event ids and also without group
''' overloads.
''' </summary>
Public Class ComboEventManager
    Inherits Infragistics.Shared.EventManagerBase

    Private m_combo As UltraCombo

    Public Sub New(ByVal combo As UltraCombo)
        MyBase.New(9)
        m_combo = combo
    End Sub

    Friend Sub EndEvent(ByVal eventid As ComboEventIds)
        MyBase.DecrementInProgress(CInt(eventid))
    End Sub

    ''' <summary>
    ''' Pair each call with EndEvent for the same id so that InProgress returns to its earlier
    ''' state.
    ''' </summary>
    Friend Sub BeginEvent(ByVal eventid As ComboEventIds)
        MyBase.IncrementInProgress(CInt(eventid))
    End Sub

    Public Overloads Function InProgress(ByVal eventid As ComboEventIds) As Boolean
        Return MyBase.InProgress(CInt(eventid))
    End Function

    Friend Function IsEventEnabled(ByVal eventid As ComboEventIds) As Boolean
        Return IsEnabled(eventid)
    End Function

    Public Overloads Function IsEnabled(ByVal eventid As ComboEventIds) As Boolean
        Return MyBase.IsEnabled(CInt(eventid))
    End Function

    Public Overloads Sub SetEnabled(ByVal eventid As ComboEventIds, ByVal enabled As Boolean)
        MyBase.SetEnabled(CInt(eventid), enabled)
    End Sub

End Class
