Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' The dialog containing the property grid for the UltraGridColumn properties.
''' </summary>
Partial Friend Class ColumnsCollectionDialog

#Region "Data Members"

	''' <summary>
	''' Holds the very collection passed in by the caller, so changes made through the dialog
	''' act on it directly.
	''' </summary>
	Private gridColumns As ColumnsCollection = Nothing
	''' <summary>
	''' Holds the band layout saved in the constructor, so that earlier state stays available
	''' for later restoring.
	''' </summary>
	Private layoutStream As System.IO.MemoryStream = Nothing
	Private propChangeHandler As Infragistics.Shared.SubObjectPropChangeEventHandler = Nothing

#End Region

#Region "Constructor"

	''' <summary>
	''' Used to create an instance of Editor Form
	''' </summary>
	''' <param name="columns">Used to get the columns in the grid.</param>
	Friend Sub New(ByVal columns As ColumnsCollection)
		' InitializeComponent must run first, since PropertyGrid1 and columnsList are created
		' there and used below.
		Me.InitializeComponent()
		Me.gridColumns = columns
		Me.PropertyGrid1.Initialize(Me.gridColumns.Band.Layout.Grid)

		' Save off the grid's layout state in case the user hits cancel, then
		' we can restore everything we had here, in the add and remove operations.
		'
		Me.layoutStream = New MemoryStream()
		' The layout is saved before any list entries are added or handlers hooked, so the
		' stream reflects the state as the dialog opened.
		Me.gridColumns.Band.Layout.Save(Me.layoutStream)

		' Listen for property changes on each column listed in the dialog.
		'
		For i As Integer = 0 To Me.gridColumns.Count - 1
			Dim column As UltraGridColumn = Me.gridColumns(i)

			Me.columnsList.AddColumn(column)
			' Every listed column gets the one delegate cached by
			' SubObjectPropChangeEventHandler, routing its property changes to OnPropChange.
			AddHandler column.SubObjectPropChanged, Me.SubObjectPropChangeEventHandler
		Next

		Me.ControlBox = False

		If Me.columnsList.Items.Count > 0 Then
			' Selecting the first entry gives the dialog an initial selection. An empty
			' collection leaves nothing selected.
			Me.columnsList.SelectedIndex = 0
		End If
	End Sub

#End Region

#Region "Properties"

	''' <summary>
	''' Created on first use and then reused for every column, so all subscriptions share a
	''' single delegate instance.
	''' </summary>
	Private ReadOnly Property SubObjectPropChangeEventHandler As Infragistics.Shared.SubObjectPropChangeEventHandler
		Get
			If Me.propChangeHandler Is Nothing Then
				Me.propChangeHandler = New Infragistics.Shared.SubObjectPropChangeEventHandler(AddressOf Me.OnPropChange)
			End If

			Return Me.propChangeHandler
		End Get
	End Property

#End Region

End Class
