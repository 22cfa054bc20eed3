Imports System.ComponentModel

''' <summary>
''' Cancelable notice that editing is about to end. Both flags are fixed at construction, so
''' Cancel is the only thing a handler can change.
''' </summary>
Public Class BeforeExitEditModeEventArgs
    Inherits CancelEventArgs

    ''' <summary>
    ''' Both start False, but the constructor always assigns each one from its argument.
    ''' </summary>
    Private m_forceExit As Boolean = False
    Private m_cancellingEditOperation As Boolean = False

    Public Sub New(ByVal forceExit As Boolean, ByVal cancelingEditOperation As Boolean)
        m_forceExit = forceExit
        m_cancellingEditOperation = cancelingEditOperation
    End Sub

    Public ReadOnly Property ForceExit() As Boolean
        Get
            Return m_forceExit
        End Get
    End Property

    Public ReadOnly Property CancellingEditOperation() As Boolean
        Get
            Return m_cancellingEditOperation
        End Get
    End Property
End Class

''' <summary>
''' Cancelable notice before the summary dialog for Column is shown; Cancel is the only writable
''' member.
''' </summary>
Public Class BeforeSummaryDialogEventArgs
    Inherits CancelEventArgs

    Private m_column As UltraGridColumn = Nothing

    Public Sub New(ByVal column As UltraGridColumn)
        m_column = column
    End Sub

    Public ReadOnly Property Column() As UltraGridColumn
        Get
            Return m_column
        End Get
    End Property
End Class

''' <summary>
''' Carries the summary value that changed; it cannot be cancelled.
''' </summary>
Public Class SummaryValueChangedEventArgs
    Inherits System.EventArgs

    Private m_summaryValue As SummaryValue = Nothing

    Public Sub New(ByVal summaryValue As SummaryValue)
        m_summaryValue = summaryValue
    End Sub

    Public ReadOnly Property SummaryValue() As SummaryValue
        Get
            Return m_summaryValue
        End Get
    End Property
End Class

''' <summary>
''' Cancelable notice before a column's filter dropdown opens. It carries the column, the rows
''' being filtered and the list of dropdown contents.
''' </summary>
Public Class BeforeRowFilterDropDownEventArgs
    Inherits CancelEventArgs

    Private m_column As UltraGridColumn = Nothing
    Private m_rows As RowsCollection = Nothing
    Private m_valueList As ValueList = Nothing

    ''' <summary>
    ''' The third argument becomes the ValueList property. All three values are read-only
    ''' afterwards, so a handler cannot substitute a different list object.
    ''' </summary>
    Public Sub New(ByVal column As UltraGridColumn, ByVal rows As RowsCollection, ByVal filterDropwDownContents As ValueList)
        m_column = column
        m_rows = rows
        m_valueList = filterDropwDownContents
    End Sub

    Public ReadOnly Property Column() As UltraGridColumn
        Get
            Return m_column
        End Get
    End Property

    Public ReadOnly Property ValueList() As ValueList
        Get
            Return m_valueList
        End Get
    End Property

    Public ReadOnly Property Rows() As RowsCollection
        Get
            Return m_rows
        End Get
    End Property
End Class

''' <summary>
''' Carries nothing beyond the inherited Cancel flag.
''' </summary>
Public Class BeforeCustomRowFilterDialogEventArgs
    Inherits CancelEventArgs

    Public Sub New()
    End Sub
End Class

''' <summary>
''' Carries the row being filtered; it cannot be cancelled.
''' </summary>
Public Class FilterRowEventArgs
    Inherits System.EventArgs

    Private m_row As UltraGridRow = Nothing

    Public Sub New(ByVal row As UltraGridRow)
        m_row = row
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
End Class

''' <summary>
''' Names the row scroll region an event concerns; it cannot be cancelled.
''' </summary>
Public Class RowScrollRegionEventArgs
    Inherits System.EventArgs

    Private m_rowScrollRegion As RowScrollRegion

    Public Sub New(ByVal rowScrollRegion As RowScrollRegion)
        m_rowScrollRegion = rowScrollRegion
    End Sub

    Public ReadOnly Property RowScrollRegion() As RowScrollRegion
        Get
            Return m_rowScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' Column-region counterpart of RowScrollRegionEventArgs.
''' </summary>
Public Class ColScrollRegionEventArgs
    Inherits System.EventArgs

    Private m_colScrollRegion As ColScrollRegion

    Public Sub New(ByVal colScrollRegion As ColScrollRegion)
        m_colScrollRegion = colScrollRegion
    End Sub

    Public ReadOnly Property ColScrollRegion() As ColScrollRegion
        Get
            Return m_colScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' Identical to DropDownEventArgs except that it derives from CancelEventArgs, so a handler can
''' stop the dropdown action. Owner stays the control given at construction.
''' </summary>
Public Class CancelableDropDownEventArgs
    Inherits CancelEventArgs

    Private m_owner As System.Windows.Forms.Control

    Public Sub New(ByVal owner As System.Windows.Forms.Control)
        m_owner = owner
    End Sub

    Public ReadOnly Property Owner() As System.Windows.Forms.Control
        Get
            Return m_owner
        End Get
    End Property
End Class

''' <summary>
''' Non-cancelable twin of CancelableDropDownEventArgs.
''' </summary>
Public Class DropDownEventArgs
    Inherits System.EventArgs

    Private m_owner As System.Windows.Forms.Control

    Public Sub New(ByVal owner As System.Windows.Forms.Control)
        m_owner = owner
    End Sub

    Public ReadOnly Property Owner() As System.Windows.Forms.Control
        Get
            Return m_owner
        End Get
    End Property
End Class

''' <summary>
''' Pairs the owning control with the selected row; both are read-only.
''' </summary>
Public Class RowSelectedEventArgs
    Inherits System.EventArgs

    Private m_owner As System.Windows.Forms.Control
    Private m_row As UltraGridRow

    Public Sub New(ByVal owner As System.Windows.Forms.Control, ByVal row As UltraGridRow)
        m_owner = owner
        m_row = row
    End Sub

    Public ReadOnly Property Owner() As System.Windows.Forms.Control
        Get
            Return m_owner
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
End Class

''' <summary>
''' Reports only a System.Type. The pending selection itself is carried by
''' BeforeSelectChangeEventArgs as NewSelections, not here.
''' </summary>
Public Class AfterSelectChangeEventArgs
    Inherits System.EventArgs

    Private m_type As System.Type

    Public Sub New(ByVal type As System.Type)
        m_type = type
    End Sub

    Public ReadOnly Property Type() As System.Type
        Get
            Return m_type
        End Get
    End Property
End Class

''' <summary>
''' Returns the same array reference it was given, since arrays are reference types. Writes into
''' its elements are therefore visible to every holder of that array.
''' </summary>
Public Class AfterGroupPosChangedEventArgs
    Inherits System.EventArgs

    Private m_posChanged As PosChanged
    Private m_groupHeaders As GroupHeader()

    Public Sub New(ByVal posChanged As PosChanged, ByVal groupHeaders As GroupHeader())
        m_posChanged = posChanged
        m_groupHeaders = groupHeaders
    End Sub

    Public ReadOnly Property PosChanged() As PosChanged
        Get
            Return m_posChanged
        End Get
    End Property

    Public ReadOnly Property GroupHeaders() As GroupHeader()
        Get
            Return m_groupHeaders
        End Get
    End Property
End Class

''' <summary>
''' Column-header form of AfterGroupPosChangedEventArgs, sharing its array the same way.
''' </summary>
Public Class AfterColPosChangedEventArgs
    Inherits System.EventArgs

    Private m_posChanged As PosChanged
    Private m_columnHeaders As ColumnHeader()

    Public Sub New(ByVal posChanged As PosChanged, ByVal columnHeaders As ColumnHeader())
        m_posChanged = posChanged
        m_columnHeaders = columnHeaders
    End Sub

    Public ReadOnly Property PosChanged() As PosChanged
        Get
            Return m_posChanged
        End Get
    End Property

    Public ReadOnly Property ColumnHeaders() As ColumnHeader()
        Get
            Return m_columnHeaders
        End Get
    End Property
End Class

''' <summary>
''' Cancelable before-counterpart of AfterSelectChangeEventArgs. It adds the pending selection
''' as NewSelections.
''' </summary>
Public Class BeforeSelectChangeEventArgs
    Inherits CancelEventArgs

    Private m_type As System.Type
    Private m_newSelections As Selected

    Public Sub New(ByVal type As System.Type, ByVal newSelections As Selected)
        m_type = type
        m_newSelections = newSelections
    End Sub

    Public ReadOnly Property Type() As System.Type
        Get
            Return m_type
        End Get
    End Property

    Public ReadOnly Property NewSelections() As Selected
        Get
            Return m_newSelections
        End Get
    End Property
End Class

''' <summary>
''' Names the band an event concerns; it cannot be cancelled.
''' </summary>
Public Class BandEventArgs
    Inherits System.EventArgs

    Private m_band As UltraGridBand

    Public Sub New(ByVal band As UltraGridBand)
        m_band = band
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return m_band
        End Get
    End Property
End Class

''' <summary>
''' Names the row an event concerns; CancelableRowEventArgs is the cancelable form.
''' </summary>
Public Class RowEventArgs
    Inherits System.EventArgs

    Private m_row As UltraGridRow

    Public Sub New(ByVal row As UltraGridRow)
        m_row = row
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
End Class

''' <summary>
''' Cancelable form of AfterGroupPosChangedEventArgs, with the same two members.
''' </summary>
Public Class BeforeGroupPosChangedEventArgs
    Inherits CancelEventArgs

    Private m_posChanged As PosChanged
    Private m_groupHeaders As GroupHeader()

    Public Sub New(ByVal posChanged As PosChanged, ByVal groupHeaders As GroupHeader())
        m_posChanged = posChanged
        m_groupHeaders = groupHeaders
    End Sub

    Public ReadOnly Property PosChanged() As PosChanged
        Get
            Return m_posChanged
        End Get
    End Property

    Public ReadOnly Property GroupHeaders() As GroupHeader()
        Get
            Return m_groupHeaders
        End Get
    End Property
End Class

''' <summary>
''' Cancelable notice before a column scroll region is removed.
''' </summary>
Public Class BeforeColRegionRemovedEventArgs
    Inherits CancelEventArgs

    Private m_colScrollRegion As ColScrollRegion

    Public Sub New(ByVal colScrollRegion As ColScrollRegion)
        m_colScrollRegion = colScrollRegion
    End Sub

    Public ReadOnly Property ColScrollRegion() As ColScrollRegion
        Get
            Return m_colScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' Arguments come original first, then new, matching the field order.
''' </summary>
Public Class BeforeColRegionSplitEventArgs
    Inherits CancelEventArgs

    Private m_originalColScrollRegion As ColScrollRegion
    Private m_newColScrollRegion As ColScrollRegion

    Public Sub New(ByVal originalColScrollRegion As ColScrollRegion, ByVal newColScrollRegion As ColScrollRegion)
        m_originalColScrollRegion = originalColScrollRegion
        m_newColScrollRegion = newColScrollRegion
    End Sub

    Public ReadOnly Property NewColScrollRegion() As ColScrollRegion
        Get
            Return m_newColScrollRegion
        End Get
    End Property

    Public ReadOnly Property OriginalColScrollRegion() As ColScrollRegion
        Get
            Return m_originalColScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' The constructor takes the new state first and the old state second, the reverse of the split
''' arguments. Swapping them at a call site would swap NewState and OldState.
''' </summary>
Public Class BeforeColRegionScrollEventArgs
    Inherits CancelEventArgs

    Private m_newState As ColScrollRegion
    Private m_oldState As ColScrollRegion

    Public Sub New(ByVal newState As ColScrollRegion, ByVal oldState As ColScrollRegion)
        m_newState = newState
        m_oldState = oldState
    End Sub

    Public ReadOnly Property NewState() As ColScrollRegion
        Get
            Return m_newState
        End Get
    End Property

    Public ReadOnly Property OldState() As ColScrollRegion
        Get
            Return m_oldState
        End Get
    End Property
End Class

''' <summary>
''' Row-region form of BeforeColRegionRemovedEventArgs.
''' </summary>
Public Class BeforeRowRegionRemovedEventArgs
    Inherits CancelEventArgs

    Private m_rowScrollRegion As RowScrollRegion

    Public Sub New(ByVal rowScrollRegion As RowScrollRegion)
        m_rowScrollRegion = rowScrollRegion
    End Sub

    Public ReadOnly Property RowScrollRegion() As RowScrollRegion
        Get
            Return m_rowScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' Carries the band and its sorted-columns collection exactly as passed. A handler can read
''' both and set Cancel, but cannot replace either.
''' </summary>
Public Class BeforeSortChangeEventArgs
    Inherits CancelEventArgs

    Private m_band As UltraGridBand
    Private m_sortedColumns As SortedColumnsCollection

    Public Sub New(ByVal band As UltraGridBand, ByVal sortedColumns As SortedColumnsCollection)
        m_band = band
        m_sortedColumns = sortedColumns
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return m_band
        End Get
    End Property

    Public ReadOnly Property SortedColumns() As SortedColumnsCollection
        Get
            Return m_sortedColumns
        End Get
    End Property
End Class

''' <summary>
''' Carries the band and parent row that the raiser supplies; Cancel is the only writable
''' member.
''' </summary>
Public Class BeforeRowInsertEventArgs
    Inherits CancelEventArgs

    Private m_band As UltraGridBand
    Private m_parentRow As UltraGridRow

    Public Sub New(ByVal band As UltraGridBand, ByVal parentRow As UltraGridRow)
        m_band = band
        m_parentRow = parentRow
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return m_band
        End Get
    End Property

    Public ReadOnly Property ParentRow() As UltraGridRow
        Get
            Return m_parentRow
        End Get
    End Property
End Class

''' <summary>
''' The constructor takes the row before the height, the reverse of the field declarations.
''' NewHeight is read-only, so a handler can refuse the size but cannot alter it.
''' </summary>
Public Class BeforeRowResizeEventArgs
    Inherits CancelEventArgs

    Private m_newHeight As Integer
    Private m_row As UltraGridRow

    Public Sub New(ByVal row As UltraGridRow, ByVal newHeight As Integer)
        m_row = row
        m_newHeight = newHeight
    End Sub

    Public ReadOnly Property NewHeight() As Integer
        Get
            Return m_newHeight
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
End Class

''' <summary>
''' Rows is the array exactly as passed. Apart from Cancel, DisplayPromptMsg is the only member
''' a handler can change.
''' </summary>
Public Class BeforeRowsDeletedEventArgs
    Inherits CancelEventArgs

    Private m_rows As UltraGridRow()
    Private m_displayPromptMsg As Boolean

    Public Sub New(ByVal rows As UltraGridRow(), ByVal displayPromptMsg As Boolean)
        m_rows = rows
        m_displayPromptMsg = displayPromptMsg
    End Sub

    Public ReadOnly Property Rows() As UltraGridRow()
        Get
            Return m_rows
        End Get
    End Property

    Public Property DisplayPromptMsg() As Boolean
        Get
            Return m_displayPromptMsg
        End Get
        Set(ByVal value As Boolean)
            m_displayPromptMsg = value
        End Set
    End Property
End Class

''' <summary>
''' Uses the same new-then-old argument order as BeforeColRegionScrollEventArgs.
''' </summary>
Public Class BeforeRowRegionScrollEventArgs
    Inherits CancelEventArgs

    Private m_newState As RowScrollRegion
    Private m_oldState As RowScrollRegion

    Public Sub New(ByVal newState As RowScrollRegion, ByVal oldState As RowScrollRegion)
        m_newState = newState
        m_oldState = oldState
    End Sub

    Public ReadOnly Property NewState() As RowScrollRegion
        Get
            Return m_newState
        End Get
    End Property

    Public ReadOnly Property OldState() As RowScrollRegion
        Get
            Return m_oldState
        End Get
    End Property
End Class

''' <summary>
''' The two regions are kept by position only: Region1 is the first argument and Region2 the
''' second.
''' </summary>
Public Class BeforeRowRegionSizeEventArgs
    Inherits CancelEventArgs

    Private m_region1 As RowScrollRegion
    Private m_region2 As RowScrollRegion

    Public Sub New(ByVal region1 As RowScrollRegion, ByVal region2 As RowScrollRegion)
        m_region1 = region1
        m_region2 = region2
    End Sub

    Public ReadOnly Property Region1() As RowScrollRegion
        Get
            Return m_region1
        End Get
    End Property

    Public ReadOnly Property Region2() As RowScrollRegion
        Get
            Return m_region2
        End Get
    End Property
End Class

''' <summary>
''' Uses the original-then-new order of BeforeColRegionSplitEventArgs.
''' </summary>
Public Class BeforeRowRegionSplitEventArgs
    Inherits CancelEventArgs

    Private m_originalRowScrollRegion As RowScrollRegion
    Private m_newRowScrollRegion As RowScrollRegion

    Public Sub New(ByVal originalRowScrollRegion As RowScrollRegion, ByVal newRowScrollRegion As RowScrollRegion)
        m_originalRowScrollRegion = originalRowScrollRegion
        m_newRowScrollRegion = newRowScrollRegion
    End Sub

    Public ReadOnly Property NewRowScrollRegion() As RowScrollRegion
        Get
            Return m_newRowScrollRegion
        End Get
    End Property

    Public ReadOnly Property OriginalRowScrollRegion() As RowScrollRegion
        Get
            Return m_originalRowScrollRegion
        End Get
    End Property
End Class

''' <summary>
''' NewValue is typed Object and read-only. The handler sees the proposed value and can only let
''' it stand or cancel it.
''' </summary>
Public Class BeforeCellUpdateEventArgs
    Inherits CancelEventArgs

    Private m_cell As UltraGridCell
    Private m_newValue As Object

    Public Sub New(ByVal cell As UltraGridCell, ByVal newValue As Object)
        m_cell = cell
        m_newValue = newValue
    End Sub

    Public ReadOnly Property Cell() As UltraGridCell
        Get
            Return m_cell
        End Get
    End Property

    Public ReadOnly Property NewValue() As Object
        Get
            Return m_newValue
        End Get
    End Property
End Class

''' <summary>
''' Column-region form of BeforeRowRegionSizeEventArgs, with the same positional meaning.
''' </summary>
Public Class BeforeColRegionSizeEventArgs
    Inherits CancelEventArgs

    Private m_region1 As ColScrollRegion
    Private m_region2 As ColScrollRegion

    Public Sub New(ByVal region1 As ColScrollRegion, ByVal region2 As ColScrollRegion)
        m_region1 = region1
        m_region2 = region2
    End Sub

    Public ReadOnly Property Region1() As ColScrollRegion
        Get
            Return m_region1
        End Get
    End Property

    Public ReadOnly Property Region2() As ColScrollRegion
        Get
            Return m_region2
        End Get
    End Property
End Class

''' <summary>
''' Cancelable form of AfterColPosChangedEventArgs.
''' </summary>
Public Class BeforeColPosChangedEventArgs
    Inherits CancelEventArgs

    Private m_posChanged As PosChanged
    Private m_columnHeaders As ColumnHeader()

    Public Sub New(ByVal posChanged As PosChanged, ByVal columnHeaders As ColumnHeader())
        m_posChanged = posChanged
        m_columnHeaders = columnHeaders
    End Sub

    Public ReadOnly Property PosChanged() As PosChanged
        Get
            Return m_posChanged
        End Get
    End Property

    Public ReadOnly Property ColumnHeaders() As ColumnHeader()
        Get
            Return m_columnHeaders
        End Get
    End Property
End Class

''' <summary>
''' Cancelable form of RowEventArgs.
''' </summary>
Public Class CancelableRowEventArgs
    Inherits CancelEventArgs

    Private m_row As UltraGridRow

    Public Sub New(ByVal row As UltraGridRow)
        m_row = row
    End Sub

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property
End Class

''' <summary>
''' Describes a data error. Code in the assembly builds it whole with the six-argument
''' constructor, or empty and then filled in with the Set methods. Outside code can only read
''' it.
''' </summary>
Public Class DataErrorInfo

    Private m_exception As System.Exception = Nothing
    Private m_row As UltraGridRow = Nothing
    Private m_cell As UltraGridCell = Nothing
    Private m_errorText As String = Nothing
    Private m_invalidValue As Object = Nothing
    ''' <summary>
    ''' Source starts as Unspecified and every other field as Nothing, which is exactly what the
    ''' empty constructor leaves.
    ''' </summary>
    Private m_source As DataErrorSource = DataErrorSource.Unspecified

    Friend Sub New()
    End Sub

    ''' <summary>
    ''' The argument order differs from the field order: exception, invalid value, row, cell,
    ''' source, then error text.
    ''' </summary>
    Friend Sub New(ByVal exception As System.Exception, ByVal invalidValue As Object, ByVal row As UltraGridRow, ByVal cell As UltraGridCell, ByVal source As DataErrorSource, ByVal errorText As String)
        m_exception = exception
        m_invalidValue = invalidValue
        m_row = row
        m_cell = cell
        m_source = source
        m_errorText = errorText
    End Sub

    Public ReadOnly Property Exception() As System.Exception
        Get
            Return m_exception
        End Get
    End Property

    Public ReadOnly Property Row() As UltraGridRow
        Get
            Return m_row
        End Get
    End Property

    Public ReadOnly Property Cell() As UltraGridCell
        Get
            Return m_cell
        End Get
    End Property

    ''' <summary>
    ''' There is no SetErrorText, so an instance made with the empty constructor keeps ErrorText
    ''' as Nothing. ErrorEventArgs built from such an instance copies that Nothing.
    ''' </summary>
    Public ReadOnly Property ErrorText() As String
        Get
            Return m_errorText
        End Get
    End Property

    Public ReadOnly Property InvalidValue() As Object
        Get
            Return m_invalidValue
        End Get
    End Property

    Public ReadOnly Property Source() As DataErrorSource
        Get
            Return m_source
        End Get
    End Property

    ''' <summary>
    ''' Each setter replaces one field and leaves the others untouched.
    ''' </summary>
    Friend Sub SetInvalidValue(ByVal value As Object)
        m_invalidValue = value
    End Sub

    Friend Sub SetCell(ByVal cell As UltraGridCell)
        m_cell = cell
    End Sub

    Friend Sub SetRow(ByVal row As UltraGridRow)
        m_row = row
    End Sub

    Friend Sub SetException(ByVal exception As System.Exception)
        m_exception = exception
    End Sub

    Friend Sub SetSource(ByVal source As DataErrorSource)
        m_source = source
    End Sub

End Class

''' <summary>
''' Describes text that a mask rejected: the text and its starting position, both fixed at
''' construction. CancelBeep is the writable flag.
''' </summary>
Public Class MaskErrorInfo

    Private m_invalidText As String = Nothing
    ''' <summary>
    ''' The -1 default is always replaced by the constructor argument.
    ''' </summary>
    Private m_startPos As Integer = -1
    Private m_cancelBeep As Boolean = False

    Friend Sub New(ByVal invalidText As String, ByVal startPos As Integer)
        m_invalidText = invalidText
        m_startPos = startPos
    End Sub

    Public ReadOnly Property InvalidText() As String
        Get
            Return m_invalidText
        End Get
    End Property

    Public ReadOnly Property StartPos() As Integer
        Get
            Return m_startPos
        End Get
    End Property

    ''' <summary>
    ''' Starts False; it is the only member here a handler can set.
    ''' </summary>
    Public Property CancelBeep() As Boolean
        Get
            Return m_cancelBeep
        End Get
        Set(ByVal value As Boolean)
            m_cancelBeep = value
        End Set
    End Property

End Class

''' <summary>
''' Cancelable error notice in three shapes. Each constructor sets ErrorType to Data, Mask or
''' Generic and fills only the matching info object. The other info properties stay Nothing, so
''' check ErrorType before reading them.
''' </summary>
Public Class ErrorEventArgs
    Inherits CancelEventArgs

    Private m_dataErrorInfo As DataErrorInfo = Nothing
    Private m_maskErrorInfo As MaskErrorInfo = Nothing
    ''' <summary>
    ''' Every constructor overwrites this Generic default.
    ''' </summary>
    Private m_errorType As Infragistics.Win.UltraWinGrid.ErrorType = Infragistics.Win.UltraWinGrid.ErrorType.Generic
    Private m_errorText As String = Nothing

    ''' <summary>
    ''' dataErrorInfo must not be Nothing, because its ErrorText is read here. The text is
    ''' copied once, so a later ErrorText assignment on these arguments leaves
    ''' DataErrorInfo.ErrorText unchanged.
    ''' </summary>
    Friend Sub New(ByVal dataErrorInfo As DataErrorInfo)
        m_errorType = Infragistics.Win.UltraWinGrid.ErrorType.Data
        m_dataErrorInfo = dataErrorInfo
        m_errorText = dataErrorInfo.ErrorText
    End Sub

    ''' <summary>
    ''' errorDescription becomes ErrorText; the mask info carries the rejected text and its
    ''' start position.
    ''' </summary>
    Friend Sub New(ByVal maskErrorInfo As MaskErrorInfo, ByVal errorDescription As String)
        m_errorType = Infragistics.Win.UltraWinGrid.ErrorType.Mask
        m_maskErrorInfo = maskErrorInfo
        m_errorText = errorDescription
    End Sub

    Friend Sub New(ByVal description As String)
        m_errorType = Infragistics.Win.UltraWinGrid.ErrorType.Generic
        m_errorText = description
    End Sub

    ''' <summary>
    ''' The setter rejects Nothing with ArgumentNullException. A constructor given Nothing text
    ''' still leaves the value as Nothing.
    ''' </summary>
    Public Property ErrorText() As String
        Get
            Return m_errorText
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then
                Throw New System.ArgumentNullException(Infragistics.Shared.E.cek("LER_Exception_309"), Infragistics.Shared.E.cek("LER_Exception_333"))
            End If
            m_errorText = value
        End Set
    End Property

    Public ReadOnly Property DataErrorInfo() As DataErrorInfo
        Get
            Return m_dataErrorInfo
        End Get
    End Property

    Public ReadOnly Property MaskErrorInfo() As MaskErrorInfo
        Get
            Return m_maskErrorInfo
        End Get
    End Property

    Public ReadOnly Property ErrorType() As Infragistics.Win.UltraWinGrid.ErrorType
        Get
            Return m_errorType
        End Get
    End Property

End Class

''' <summary>
''' Cannot be cancelled; instead a handler steers the outcome through three writable flags.
''' ForceExit stays as constructed.
''' </summary>
Public Class CellDataErrorEventArgs
    Inherits System.EventArgs

    Private m_forceExit As Boolean
    Private m_stayInEditMode As Boolean
    Private m_raiseErrorEvent As Boolean
    Private m_restoreOriginalValue As Boolean

    ''' <summary>
    ''' The defaults derive from forceExit: with True, StayInEditMode starts False, and with
    ''' False it starts True. RaiseErrorEvent always starts True and RestoreOriginalValue False.
    ''' </summary>
    Friend Sub New(ByVal forceExit As Boolean)
        m_forceExit = forceExit
        m_stayInEditMode = Not forceExit
        m_raiseErrorEvent = True
        m_restoreOriginalValue = False
    End Sub

    Public ReadOnly Property ForceExit() As Boolean
        Get
            Return m_forceExit
        End Get
    End Property

    ''' <summary>
    ''' A handler may set this to True even when ForceExit is True; the constructor sets only
    ''' its starting value.
    ''' </summary>
    Public Property StayInEditMode() As Boolean
        Get
            Return m_stayInEditMode
        End Get
        Set(ByVal value As Boolean)
            m_stayInEditMode = value
        End Set
    End Property

    Public Property RaiseErrorEvent() As Boolean
        Get
            Return m_raiseErrorEvent
        End Get
        Set(ByVal value As Boolean)
            m_raiseErrorEvent = value
        End Set
    End Property

    Public Property RestoreOriginalValue() As Boolean
        Get
            Return m_restoreOriginalValue
        End Get
        Set(ByVal value As Boolean)
            m_restoreOriginalValue = value
        End Set
    End Property

End Class
