' Stands in for the grid's event argument classes that GridEventArgs.vb does not hold.
Imports System.ComponentModel

Public Class CellEventArgs
    Inherits System.EventArgs
    Private m_cell As UltraGridCell
    Public Sub New(ByVal cell As UltraGridCell)
        m_cell = cell
    End Sub
    Public ReadOnly Property Cell() As UltraGridCell
        Get
            Return m_cell
        End Get
    End Property
End Class

Public Class CancelableCellEventArgs
    Inherits CancelEventArgs
    Private m_cell As UltraGridCell
    Public Sub New(ByVal cell As UltraGridCell)
        m_cell = cell
    End Sub
    Public ReadOnly Property Cell() As UltraGridCell
        Get
            Return m_cell
        End Get
    End Property
End Class

Public Class CancelableAutoSizeEditEventArgs
    Inherits CancelEventArgs
    Private m_autoSizeEdit As Boolean
    Public Sub New(ByVal autoSizeEdit As Boolean)
        m_autoSizeEdit = autoSizeEdit
    End Sub
    Public ReadOnly Property AutoSizeEdit() As Boolean
        Get
            Return m_autoSizeEdit
        End Get
    End Property
End Class

Public Class InitializeGroupByRowEventArgs
    Inherits System.EventArgs
    Private m_row As UltraGridGroupByRow
    Private m_reInitialize As Boolean
    Public Sub New(ByVal row As UltraGridGroupByRow, ByVal reInitialize As Boolean)
        m_row = row
        m_reInitialize = reInitialize
    End Sub
    Public ReadOnly Property Row() As UltraGridGroupByRow
        Get
            Return m_row
        End Get
    End Property
    Public ReadOnly Property ReInitialize() As Boolean
        Get
            Return m_reInitialize
        End Get
    End Property
End Class

Public Class InitializeRowEventArgs
    Inherits System.EventArgs
    Private m_row As UltraGridRow
    Private m_reInitialize As Boolean
    Public Sub New(ByVal row As UltraGridRow, ByVal reInitialize As Boolean)
        m_row = row
        m_reInitialize = reInitialize
    End Sub
    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
    Public ReadOnly Property ReInitialize() As Boolean
        Get
            Return m_reInitialize
        End Get
    End Property
End Class

Public Class InitializeLayoutEventArgs
    Inherits System.EventArgs
    Private m_layout As UltraGridLayout
    Public Sub New(ByVal layout As UltraGridLayout)
        m_layout = layout
    End Sub
    Public ReadOnly Property Layout() As UltraGridLayout
        Get
            Return m_layout
        End Get
    End Property
End Class
