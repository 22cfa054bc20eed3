#Region "Imports"

Imports System.Drawing
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

Imports Infragistics.Win
Imports Infragistics.Shared

#End Region

#Region "ColumnPositionInfo Class"

''' <summary>
''' Holds one column's position data: the column, its first and last positions, its group, its
''' position within that group, and a PosChanged value. Only the constructor is shown, and it
''' leaves every field empty or zero.
''' </summary>
Friend Class ColumnPositionInfo

#Region "Data Members"

	Friend PositionChanged As PosChanged
	Friend Column As UltraGridColumn
	Friend FirstPosition As Integer
	Friend LastPosition As Integer
	Friend Group As UltraGridGroup
	Friend GroupPosition As Integer

#End Region

	''' <summary>
	''' Only the reference and integer fields are set here, so PositionChanged keeps the default
	''' value of its type.
	''' </summary>
	Friend Sub New()
		Me.Column = Nothing
		Me.Group = Nothing
		Me.FirstPosition = 0
		Me.LastPosition = 0
		Me.GroupPosition = 0
	End Sub

End Class

#End Region

#Region "LayoutHelper Class"

''' <summary>
''' Has only an empty public constructor and no other members.
''' </summary>
Friend Class LayoutHelper

	Public Sub New()
	End Sub

End Class

#End Region

#Region "ColumnUITypeEditor Class"
''' <summary>
''' The editor type used for the columns property.
''' </summary>
Public Class ColumnUITypeEditor
	Inherits System.Drawing.Design.UITypeEditor

	''' <summary>
	''' Overridden. Returns the Editor style for the control. 
	''' </summary>
	''' <param name="context">The ITypeDescriptorContext</param>
	Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
		'' Return the style of control to use.
		Return UITypeEditorEditStyle.Modal
	End Function

	''' <summary>
	''' Assign the collection editor.
	''' </summary>
	''' <param name="provider">The IServiceProvider(IwindowsFormEditorService).</param>
	''' <param name="context">The context to the Columns property.</param>
	''' <param name="value">The value of the column.</param>
	Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
		' Without a context, an instance being edited, or a service provider there is nothing
		' to open the dialog against, so the incoming value is handed back unchanged.
		If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
			Return value
		End If

		'' Hold on to the window form editor object.
		Dim windowsFormsEditorService As IWindowsFormsEditorService = Nothing

		'' Get window form editor object.
		windowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

		'' If window form editor exists, then use the collection editor.
		If Not windowsFormsEditorService Is Nothing Then
			' Only a non-null ColumnsCollection opens the dialog. Any other value, or a
			' missing editor service, falls through and is returned as is.
			If Not value Is Nothing Then
				If TypeOf value Is ColumnsCollection Then
					'' Use the columns collection editor if its the column's collection.
					Try
						' The dialog is shown modally through the designer's editor service,
						' which matches the Modal style from GetEditStyle. The collection
						' instance itself is passed in. An exception thrown while building or
						' showing the dialog is caught here, so the editor still returns
						' normally.
						Using dialog As New ColumnsCollectionDialog(TryCast(value, ColumnsCollection))
							windowsFormsEditorService.ShowDialog(dialog)
						End Using
					Catch
					End Try
				End If
			End If
		End If
		' Every path hands back the same object that was passed in.
		Return value
	End Function
End Class
	#End Region ' ColumnUITypeEditor Class

#Region "ColumnDataTypeUITypeEditor"
''' <summary>
''' UI Type editor for a column's DataType property.
''' </summary>
Public Class ColumnDataTypeUITypeEditor
	Inherits System.Drawing.Design.UITypeEditor

	''' <summary>
	''' Overridden. Returns the Editor style for the control. 
	''' </summary>
	''' <param name="context">The ITypeDescriptorContext</param>
	Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
		' With DropDown style the property grid shows an arrow button and calls EditValue to
		' host a control under the property.
		Return UITypeEditorEditStyle.DropDown
	End Function

	''' <summary>
	''' Assign the drop down list behavior.
	''' </summary>
	''' <param name="provider">The IServiceProvider(IwindowsFormEditorService).</param>
	''' <param name="context">The context to the DataType property.</param>
	''' <param name="value">The value of the column.</param>
	Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
		' Without a context, an instance or a provider there is nothing to edit, so the
		' current type is returned unchanged.
		If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
			Return value
		End If

		'' Get window form editor object.
		Me.editorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

		' The service is kept in a field rather than a local because CommitDataType runs as a
		' Click handler while the drop-down is open and needs the service to close it.
		If Not Me.editorService Is Nothing Then
			' Only an UltraGridColumn instance can be edited; for any other instance type the
			' value is returned untouched.
			Dim column As UltraGridColumn = TryCast(context.Instance, UltraGridColumn)

			If column Is Nothing Then
				Return value
			End If

			' A bound column's DataType can't be picked here, so the edit fails with
			' NotSupportedException instead of returning a value.
			If column.IsBound Then
				Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_102"))
			End If

			' The array bound of 15 gives exactly sixteen slots, one per listed type. Adding a
			' type means raising the bound too, or the initializer won't compile.
			Dim availableDataTypes As Object() = New Object(15) {GetType(String), _
															     GetType(Boolean), GetType(Int32), _
																 GetType(Double), GetType(Single), _
																 GetType(DateTime), GetType(UInt32), _
																 GetType(Int64), GetType(Int16), _
																 GetType(UInt64), GetType(UInt16), _
																 GetType(Decimal), GetType(Byte), _
																 GetType(SByte), GetType(Guid), GetType(Color)}

			Dim listBox As DropDownListBox = New DropDownListBox(availableDataTypes, GetType(String).GetType())

			' Clicking an item closes the drop-down through CommitDataType, which ends the
			' blocking DropDownControl call below.
			AddHandler listBox.Click, AddressOf Me.CommitDataType

			' Fit the box so no scrolling is necessary
			'
			If listBox.PreferredHeight < listBox.Height Then
				' The list is only ever shrunk to its preferred height, never grown, so a list
				' already shorter than that keeps its size.
				listBox.Height = listBox.PreferredHeight
			End If

			' DropDownControl blocks until the drop-down closes, either through CommitDataType
			' or because the user dismisses it, so the selection is read only after this
			' returns.
			Me.editorService.DropDownControl(listBox)

			If Not listBox.SelectedItem Is Nothing Then
				' A selection alone isn't enough: only a clicked item replaces the value, so
				' closing the drop-down another way keeps the old type. If the selected item
				' is not a Type, TryCast makes the new value Nothing.
				If listBox.WasItemClicked Then
					value = TryCast(listBox.SelectedItem, Type)
				End If
			End If
		End If

		Return value
	End Function ' EditValue

	''' <summary>
	''' This is the Click handler attached in EditValue. The null check covers a click arriving
	''' when no service was obtained.
	''' </summary>
	Private Sub CommitDataType(ByVal sender As Object, ByVal e As EventArgs)
		If Not (editorService Is Nothing) Then
			editorService.CloseDropDown()
		End If
	End Sub

	#Region "Data Members Declarations"

	''' <summary>
	''' Set on each EditValue call and read by CommitDataType, so it holds the service from the
	''' most recent edit.
	''' </summary>
	Private editorService As IWindowsFormsEditorService = Nothing
	#End Region
End Class ' ColumnDataTypeUITypeEditor
   #End Region 'ColumnDataTypeUITypeEditor

Namespace Design

    #Region "ColumnEditorControlReferenceConverter"
    ''' <summary>
    ''' This class is used to convert the EditorControl to a string value for use in the Property Grid and also help
    ''' filter the list of controls to only contain controls that work with the current column.
    ''' </summary>
    Public Class ColumnEditorControlReferenceConverter
        Inherits System.ComponentModel.ComponentConverter
        ''' <summary>
        ''' Passes the type on to ComponentConverter, which supplies the candidate components that
        ''' IsValueAllowed then filters.
        ''' </summary>
        Public Sub New(ByVal type As Type)
            MyBase.New(type)
        End Sub

        ''' <summary>
        ''' Called for each candidate component when the property grid builds the list of standard
        ''' values. A False result leaves that candidate out.
        ''' </summary>
        Protected Overloads Overrides Function IsValueAllowed(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object) As Boolean
            ' When no column is being edited, nothing is allowed and every candidate, Nothing
            ' included, gets False.
            Dim column As UltraGridColumn = If(context IsNot Nothing, TryCast(context.Instance, UltraGridColumn), Nothing)

            If Not column Is Nothing Then
                ' Nothing is always allowed for a column, so the reference can be cleared.
                If value Is Nothing Then
                    Return True
                End If

                ' A control counts only if it implements IProvidesEmbeddableEditor and exposes a
                ' non-null Editor that IsEditorTypeCompatibleHelper accepts for this column. For
                ' example, a control whose Editor is Nothing is rejected.
                Dim provider As IProvidesEmbeddableEditor = TryCast(value, IProvidesEmbeddableEditor)

                If Not provider Is Nothing Then
                    Dim editor As EmbeddableEditorBase = provider.Editor

                    If Not editor Is Nothing AndAlso column.IsEditorTypeCompatibleHelper(editor) Then
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns whether this converter can convert the object to the specified type using the specified context.
        ''' </summary>  	
        ''' <param name="context">A System.ComponentModel.ITypeDescriptorContext that provides a format context</param>
        ''' <returns>GetPropertiesSupported returns true if this object supports properties; otherwise, false; PropertiesSupported 
        ''' returns false by default</returns>
        Public Overrides Function GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            ' Returning False keeps the property grid from offering to expand the referenced
            ' control's properties under this property.
            Return False
        End Function
    End Class

    #End Region 'ColumnEditorControlReferenceConverter
End Namespace
