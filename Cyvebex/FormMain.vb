Option Strict Off
Option Explicit On 

Imports System.Data.OleDb
Imports System.Drawing.Color
Imports ADODB
Imports JRO
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinStatusBar
Imports Infragistics
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports SelreLio.Windows.Forms

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' All five are Object, because the As clause applies to every name in the list. With Option
    ''' Strict Off, members called on them are bound late, so a wrong type only shows as an error at
    ''' run time.
    ''' </summary>
    Public Temp1, Temp2, Temp3, Temp4, Temp5 As Object
    ''' <summary>
    ''' Nothing until assigned. Code that compares it before any edit has started sees Nothing
    ''' rather than an empty text.
    ''' </summary>
    Public TreeNodeTextBeforeEdit As String
    ''' <summary>
    ''' Stored as free text rather than an enumeration, so the compiler checks neither the values
    ''' assigned nor the values compared. Every spelling used must match exactly.
    ''' </summary>
    Public EditMode As String
    ''' <summary>
    ''' Starts at 0 until a recipe is made active, so a key of 0 cannot by itself tell "none chosen"
    ''' apart from a real code of 0.
    ''' </summary>
    Public ActiveRecipeCode As Integer
    ''' <summary>
    ''' Defaults to 0, which is also the index of the first row, so the field alone does not show
    ''' whether a deletion has been recorded.
    ''' </summary>
    Public DeletedRowIndex As Integer
    ''' <summary>
    ''' Booleans start False. Both flags keep their value between events until code resets them.
    ''' </summary>
    Public RowClick As Boolean
    Public FoundText As Boolean
    ''' <summary>
    ''' Both are Single, because the As clause covers each name in the list. Both are 0 until
    ''' assigned, so any ratio taken from them needs them set first.
    ''' </summary>
    Public FormScaleWidth, FormScaleHeight As Single
    ''' <summary>
    ''' Declared as a plain Public Form and not WithEvents, so the class can only handle its events
    ''' through AddHandler.
    ''' </summary>
    Public SplashScreen As System.Windows.Forms.Form
    Friend WithEvents OleDbDeleteCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbUpdateCommand3 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbInsertCommand3 As System.Data.OleDb.OleDbCommand
    ''' <summary>
    ''' One-dimensional and Nothing until it is sized. Indexing it before that throws a
    ''' NullReferenceException.
    ''' </summary>
    Public PrintPageTitle() As String
    ''' <summary>
    ''' These counters survive between PrintPage calls because they are fields. Each starts at 0 and
    ''' keeps its last value after a print job, so a new job sees the old values unless code resets
    ''' them before printing.
    ''' </summary>
    Public currentPage As Integer
    Public totalPages As Integer
    Public currentRow As Integer
    Public totalRows As Integer
    ''' <summary>
    ''' Starts at 0. Any count of rows or pages derived by dividing by it needs it set to a positive
    ''' value first.
    ''' </summary>
    Public charsPerRow As Integer
    ''' <summary>
    ''' Free text, so the compiler does not check its values. It is Nothing until assigned.
    ''' </summary>
    Public printTarget As String
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

End Class
