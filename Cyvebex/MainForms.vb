Option Strict On
Option Explicit On

''' <summary>
''' Holds one process-wide FormMain reference in a shared field, so every caller sees the same
''' instance, which is Nothing until assigned.
''' </summary>
Public Class MainForms
    Private Shared m_FormMain As FormMain
    Public Shared Property FormMain() As FormMain
        Get
            Return m_FormMain
        End Get
        Set(ByVal Value As FormMain)
            m_FormMain = Value
        End Set
    End Property
End Class
