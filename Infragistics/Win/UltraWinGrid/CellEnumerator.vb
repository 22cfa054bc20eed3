Imports System.Collections
Imports Infragistics.Shared

''' <summary>
'''    Enumerator object for iterating a collection of cell.
''' </summary>
Public Class CellEnumerator
    Inherits DisposableObjectEnumeratorBase


    ''' <summary>
    '''    Creates a new instance of the enumerator.
    ''' </summary>
    ''' <param name="cells">The <seealso cref="CellsCollection"></seealso> to enumerate.</param>
    Public Sub New(ByVal cells As CellsCollection)
        ' The cells enumerated are those of the collection handed to the base enumerator.
        ' CellsCollection.GetEnumerator syncs its list before calling this.
        MyBase.New(cells)
    End Sub

    ''' <summary>
    '''    Creates a new instance of a <seealso cref="CellEnumerator"></seealso>. It enumerates the cells in <paramref name="cells"/>.
    ''' </summary>
    ''' <param name="cells">A <seealso cref="SelectedCellsCollection"></seealso> to enumerate.</param>
    '''
    Public Sub New(ByVal cells As SelectedCellsCollection)
        ' The same enumerator type also walks a SelectedCellsCollection.
        MyBase.New(cells)
    End Sub

    ''' <summary>
    '''    Object the enumerator is current at.
    ''' </summary>
    Public ReadOnly Property Current() As UltraGridCell

        Get
            ' Gives typed access to the base enumerator's current element. DirectCast throws
            ' if that element is not an UltraGridCell.
            Return DirectCast(DirectCast(Me, IEnumerator).Current, UltraGridCell)
        End Get

    End Property

End Class  'CellEnumerator
