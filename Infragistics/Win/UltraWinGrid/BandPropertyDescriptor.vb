#Region "BandPropertyDescriptor"

''' <summary>
''' Exposes a band's rows to data binding as a single property whose value is the row object
''' itself, and pushes assigned values back into the band's bound list.
''' </summary>
Friend Class BandPropertyDescriptor
	Inherits System.ComponentModel.PropertyDescriptor

	Private m_type As System.Type = Nothing
	''' <summary>
	''' Supplies both the read-only state reported to binding and the list that SetValue writes
	''' into.
	''' </summary>
	Private m_band As UltraGridBand = Nothing

#Region "BandPropertyDescriptor Constructor"

	Friend Sub New(ByVal type As System.Type, ByVal band As UltraGridBand, ByVal name As String)
		' No attributes are passed, so the descriptor carries only its name.
		MyBase.New(name, Nothing)

		Me.m_type = type
		Me.m_band = band

	End Sub

#End Region ' BandPropertyDescriptor Constructor

#Region "IsReadOnly"

	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			' Read-only state follows the band at each call rather than being fixed when the
			' descriptor is built.
			Return Me.m_band.IsReadOnly
		End Get
	End Property

#End Region ' IsReadOnly

#Region "PropertyType"

	Public Overrides ReadOnly Property PropertyType() As System.Type
		Get
			Return Me.m_type
		End Get
	End Property

#End Region ' PropertyType

#Region "ComponentType"

	Public Overrides ReadOnly Property ComponentType() As System.Type
		Get
			' Reports the same type as PropertyType, because the component and its value are
			' the same object.
			Return Me.m_type
		End Get
	End Property

#End Region ' ComponentType

#Region "CanResetValue"

	Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
		Return False
	End Function

#End Region ' CanResetValue

#Region "GetValue"

	Public Overrides Function GetValue(ByVal component As Object) As Object
		' Hands back the component unchanged: the bound value of a row is the row.
		Return component
	End Function

#End Region ' GetValue

#Region "ResetValue"

	''' <summary>
	''' Kept empty to match CanResetValue, which never allows a reset.
	''' </summary>
	Public Overrides Sub ResetValue(ByVal component As Object)
		' Do nothing.
	End Sub

#End Region ' ResetValue

#Region "SetValue"

	Public Overrides Sub SetValue(ByVal rowObject As Object, ByVal value As Object)
		' The argument must be an UltraGridRow, or CType throws an InvalidCastException.
		Dim aGridRow As UltraGridRow = CType(rowObject, UltraGridRow)

		' Replaces the list entry at the row's ListIndex, so that index must lie within the
		' band's list.
		Me.m_band.List(aGridRow.ListIndex) = value

		' Called only after the list entry has been replaced.
		aGridRow.bbn()
	End Sub

#End Region ' SetValue

#Region "ShouldSerializeValue"

	Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
		Return True
	End Function

#End Region ' ShouldSerializeValue

End Class

#End Region ' BandPropertyDescriptor
