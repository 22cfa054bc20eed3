#Region "Imports"

Imports System.Drawing
Imports System.Windows.Forms

#End Region

#Region "ColumnListBox class"

Partial Friend Class ColumnListBox
	Inherits System.Windows.Forms.ListBox

	Private Const INDEX_NONE As Integer = -1
	Private Const VERTICAL_MARGIN As Integer = 2
	Private Const HORIZONTAL_MARGIN As Integer = 2

	Private lastClientSize As System.Drawing.Size
	Private lastHorizontalExtent As System.Drawing.Size

	''' <summary>
	''' Used to hide the horizontal scroll bar when the 
	''' columns fit. Also used for the horiz scroll bar to
	''' disappear when the length of a column is 
	''' shortened.
	''' </summary>
	''' <param name="e">OnResize envents arguments to change size of the list.</param>
	Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
		If Me.Width < Me.lastClientSize.Width Then
			Me.ResetHorizontalExtent()
		End If

		Me.lastClientSize = Me.Size

		MyBase.OnResize(e)
	End Sub

	''' <summary>
	''' OnDrowItem overridden to acquire custom drawing properties of the columns.
	''' </summary>
	''' <param name="e">DrawItemEventArgs that provides event arguments for drawing properties.</param>
	Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
		If Me.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed Then
			Me.DoCustomDraw(e)
		End If

		MyBase.OnDrawItem(e)
	End Sub

	Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
		Me.ResetHorizontalExtent()
		MyBase.OnFontChanged(e)
	End Sub

End Class

#End Region

#Region "ColumnList class"

Friend Class ColumnList
	Inherits ColumnListBox

	''' <summary>
	''' OnDrowItem overridden to draw bound columns in the gray text color.
	''' </summary>
	''' <param name="e">DrawItemEventArgs that provides event arguments for drawing properties.</param>
	Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
		Dim args As DrawItemEventArgs = e

		If e.Index >= 0 AndAlso e.Index < Me.Items.Count Then
			Dim column As UltraGridColumn = TryCast(Me.Items(e.Index), UltraGridColumn)

			If column IsNot Nothing AndAlso column.IsBound Then
				args = New DrawItemEventArgs(e.Graphics, e.Font, e.Bounds, e.Index, e.State, SystemColors.GrayText, e.BackColor)
			End If
		End If

		MyBase.OnDrawItem(args)
	End Sub

	Public Sub New()
	End Sub

End Class

#End Region
