#Region "RowScrollbarUIElement"

Public Class RowScrollbarUIElement
	Inherits Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement

	''' <summary>
	''' Stays Nothing until AttachScrollRegion is called.
	''' </summary>
	Private m_scrollRegion As RowScrollRegion

	Friend Sub New(ByVal parent As UIElement, ByVal scrollInfo As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo)
			MyBase.New(parent, scrollInfo)
	End Sub

	Friend Sub AttachScrollRegion(ByVal region As RowScrollRegion, ByVal scrollInfo As Infragistics.Win.UltraWinScrollBar.ScrollBarInfo)
		Me.m_scrollRegion = region
		' The region also becomes the element's primary context before Reset applies the new
		' scroll info.
		Me.PrimaryContext = region
           Me.Reset(scrollInfo)
	End Sub

	' Make the scroll region available through a public property
	'
	Public ReadOnly Property RowScrollRegion() As RowScrollRegion
		Get
			' Returns Nothing if AttachScrollRegion has not yet been called.
			Return Me.m_scrollRegion
		End Get
	End Property

	End Class

#End Region ' RowScrollbarUIElement
