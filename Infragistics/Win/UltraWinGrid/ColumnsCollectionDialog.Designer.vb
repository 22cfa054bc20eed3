Partial Friend Class ColumnsCollectionDialog
	Inherits System.Windows.Forms.Form

#Region "Designer variables"

	Private OK As System.Windows.Forms.Button
	Private label1 As System.Windows.Forms.Label
	Private PropertyGrid1 As Infragistics.Shared.UltraPropPagePropertyGrid
	Private MoveDown As System.Windows.Forms.Button
	Private columnsList As ColumnList
	Private label2 As System.Windows.Forms.Label
	Private MoveUp As System.Windows.Forms.Button
	Private Cancel As System.Windows.Forms.Button
	Private contextMenu1 As System.Windows.Forms.ContextMenu
	Private menuItem1 As System.Windows.Forms.MenuItem
	Private menuItem2 As System.Windows.Forms.MenuItem
	Private menuItem3 As System.Windows.Forms.MenuItem
	Private menuItem4 As System.Windows.Forms.MenuItem
	Private components As System.ComponentModel.Container = Nothing

#End Region

#Region "Dispose"

	''' <summary>
	''' Clean up any resources being used.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso Me.components IsNot Nothing Then
			Me.components.Dispose()
		End If

		MyBase.Dispose(disposing)
	End Sub

#End Region

End Class
