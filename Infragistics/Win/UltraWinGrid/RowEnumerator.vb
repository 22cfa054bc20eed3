Imports System.ComponentModel

#Region "RowEnumerator Class"

''' <summary>
''' Provides support for enumeration of <see cref="UltraGridRow"/> objects.
''' </summary>
Public Class RowEnumerator
	Inherits Infragistics.Shared.DisposableObjectEnumeratorBase

	''' <summary>
	''' Initializes a new instance of the <see cref="RowEnumerator"/> class.
	''' </summary>
	''' <param name="rows">The <see cref="RowsCollection"/> to enumerate.</param>
	Public Sub New(ByVal rows As RowsCollection)
		' Iteration is left to the base enumerator; this class only adds a Current typed as
		' UltraGridRow.
		MyBase.New(rows)
	End Sub

	''' <summary>
	''' Initializes a new instance of the <see cref="RowEnumerator"/> class.
	''' </summary>
	''' <param name="rows">The <see cref="SelectedRowsCollection"/> to enumerate.</param>
	Public Sub New(ByVal rows As SelectedRowsCollection)
		' Selected rows go to the same base enumerator, so both kinds of collection yield rows
		' alike.
		MyBase.New(rows)
	End Sub

	''' <summary>
	''' Gets the <see cref="UltraGridRow"/> object at the current position of the enumerator.
	''' </summary>
	Public Overloads ReadOnly Property Current() As UltraGridRow
		Get
			' The cast through IEnumerator reaches the base's untyped Current, and CType
			' throws if the item is not an UltraGridRow.
			Return CType(CType(Me, System.Collections.IEnumerator).Current, UltraGridRow)
		End Get
	End Property
End Class

#End Region	
