Imports Infragistics.Shared

''' <summary>
''' The attribute can only be applied to classes, and because it is Friend and NotInheritable it
''' cannot be used or extended outside this assembly.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Friend NotInheritable Class GridLicenseAttribute
	Inherits UltraLicenseAttributeBase

	''' <summary>
	''' This shared table is built once and returned by LicensedWithProducts, so every instance
	''' reports the same list of products whose licenses also cover the named component.
	''' </summary>
	Private Shared productInfos() As UltraProductInfoBase = _
		New UltraProductInfoBase() {New UltraProductInfo("UltraWinGrid", _
		"Infragistics.UltraWinGrid.NET", "3301", _
		New Guid("{9908AACF-EEC4-4D89-951D-8D8DE6339A6C}"), True, CByte(2), CByte(0)), _
		New UltraProductInfo("UltraWinSuite", "Infragistics.UltraWinSuite.NET", _
		"8101", New Guid("{45D15D75-8828-4224-B4BB-15C6F3144D34}"), True, CByte(2), CByte(0)), _
		New UltraProductInfo("NetAdvantage Suite", "Infragistics.NET.Advantage", _
		"8401", New Guid("{2353EDA0-6995-4113-807F-9EB2D7E31649}"), True, CByte(2), CByte(0))}

	''' <summary>
	''' The component name goes straight to the base attribute, which does the rest of the
	''' license handling.
	''' </summary>
	Public Sub New(ByVal componentName As String)
		MyBase.New(componentName)
	End Sub

	Public Overrides ReadOnly Property LicensedWithProducts() As UltraProductInfoBase()
		Get
			' The shared array itself is returned, so every caller gets the same array object.
			Return productInfos
		End Get
	End Property

End Class
