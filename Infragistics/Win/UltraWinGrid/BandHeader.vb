#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap

#End Region ' Imports 

''' <summary> 
''' A member class of the UltraGridBand object. The BandHeader object represents the bar with the band's caption at the top of a band.
''' </summary>
''' <remarks>
''' <para class="body">A BandHeader object is a member class of an UltraGridBand object. You access the BandHeader object through the <b>UltraGridBand.Header</b> property. In most cases, you will simply use this object to access other objects, such as the <b>UltraGridColumn</b> or <b>Appearance</b> objects.</para>
''' </remarks>
<Serializable()> _
Public NotInheritable Class BandHeader
	Inherits HeaderBase
	Implements ISerializable

	''' <summary>
	''' Owning band; almost every property here reads through it. Only the normal constructor
	''' and ReplaceBand set it, so after deserialization it stays Nothing until ReplaceBand
	''' runs.
	''' </summary>
	Private _band As UltraGridBand = Nothing

#Region "Constructors"

	Friend Sub New( band As UltraGridBand )
		Me._band = band
	End Sub


#Region "Constructor For Deserialization"

	Public Sub New( info As SerializationInfo, context As StreamingContext )

		' visiblePos starts at -1 before DeserializeHelper reads the serialized values.
		Me.visiblePos = -1

		Me.DeserializeHelper( info, context )
	End Sub

#End Region ' Constructor For Deserialization

#Region "Friend Methods"

	''' <summary>
	''' Rebinds the header to another band and dirties the visible position so it is worked out
	''' again for the new band.
	''' </summary>
	Friend Sub ReplaceBand( band As UltraGridBand )
		Me._band = band
		Me.DirtyVisiblePosition()
	End Sub

#End Region ' Friend methods

#End Region

#Region " Serialization Implementation "

	''' <summary>
	''' Explicit interface implementation that forwards to the base GetObjectData.
	''' </summary>
	Private Sub ISerializable_GetObjectData( info As SerializationInfo, context As StreamingContext ) Implements ISerializable.GetObjectData
		Me.GetObjectData( info, context )
	End Sub

#End Region ' Serialization Implementation 

#Region "Properties"

	Friend Overrides ReadOnly Property DefaultHeaderCaption As String
		Get
			Return Me.Band.Key
		End Get
	End Property

	Friend Overrides ReadOnly Property Extent As Integer
		Get
			' Band extent measured with BandOrigin.RowSelector as the starting edge.
			Return Me.Band.GetExtent( BandOrigin.RowSelector )
		End Get
	End Property

#Region "ExtentImpl"

	''' <summary>
	''' Width used for the band header bar. Inside an exclusive column scroll region it is that
	''' region's width for the band less the pre-row area, for example 500 - 20 = 480; otherwise
	''' it is the full Extent.
	''' </summary>
	Friend Function GetRegionOrigin( colScrollRegion As ColScrollRegion ) As Integer
		If colScrollRegion IsNot Nothing AndAlso colScrollRegion.ExclusiveColScrollRegion IsNot Nothing Then
			Return colScrollRegion.GetExclusiveScrollRegionWidthForBand(Me.Band) - Me.Band.PreRowAreaExtent
		End If

		Return Me.Extent
	End Function

	Friend Overrides Sub SetExtent( ByVal newExtent As Integer, ByVal userAction As Boolean )
		If Me.Column Is Nothing Then
			Return
		End If

		' The first header's extent includes the row selector area, which is not part of the
		' column width, so it is subtracted first; for example, 200 with a 16-wide selector
		' sets a width of 184.
		If Me.FirstItem Then
			newExtent -= Me.RowSelectorExtent
		End If

		Me.Column.SetWidthHelper( newExtent, True, True, True, True, True )
	End Sub

#End Region ' ExtentImpl

	<Browsable(False)> _
	Public Overrides ReadOnly Property Band As UltraGridBand
		Get
			Return Me._band
		End Get
	End Property

	Friend Overrides Function GetBandExtent( ByVal includePreRowArea As Boolean ) As Integer
		Return Me.Band.GetHeaderExtent( includePreRowArea )
	End Function

#Region "Height"

	Public Overrides ReadOnly Property Height As Integer
		Get
			Return Me.CalcHeaderHeight()
		End Get
	End Property

	''' <summary>
	''' The height is the larger of the text height (from the resolved appearance's font) and
	''' the image height, plus twice the header border thickness, plus 4. For example, text 13,
	''' image 16 and border 1 give 16 + 2 + 4 = 22.
	''' </summary>
	Friend Function CalcHeaderHeight() As Integer
		If Me.Band.HeaderVisible = False Then
			Return 0
		End If

		Dim headerHeight As Integer = 0
		Dim textHeight As Integer = 0

		' retrieve height of the header text based on any character
		' including text attributes
		Dim appData As New AppearanceData()
		Dim requestedProps As AppearancePropFlags = CType(65011976L, AppearancePropFlags)

		Me.ResolveAppearance( appData, requestedProps )
		textHeight = Me.Band.Layout.GetFontHeightWithAttributes( appData )

		' figure out the dimension for any image based on its size 
		Dim imageSize As Size = Size.Empty
		' Only an image that resolves through the grid's ImageList to a real Image contributes
		' its height.
		If appData.Image IsNot Nothing Then
			Dim img As Image = appData.GetImage( Me.Band.Layout.Grid.ImageList )
			If img IsNot Nothing Then
				imageSize = img.Size
			End If
		End If

		' get the max height of the image or the text
		headerHeight = Math.Max( textHeight, imageSize.Height )

		' add in any border, padding and/or margin spacing
		headerHeight += 2 * Me.Band.Layout.GetBorderThickness( Me.Band.BorderStyleHeaderResolved )
		headerHeight += 4

		Return headerHeight
	End Function

#End Region ' Height

#Region "VisiblePosition"

       ''' <summary>
       ''' Reading works as in the base class, but setting always throws.
       ''' ShouldSerializeVisiblePosition returning False keeps designers from writing the value.
       ''' </summary>
       <EditorBrowsable(EditorBrowsableState.Never), _
        Browsable(False), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
       Public Overrides Property VisiblePosition() As Integer
           Get
               Return MyBase.VisiblePosition
           End Get
           Set(ByVal Value As Integer)
               ' Assigning to the visible position property should never be done at runtime.
               ' 
               Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LE_NotSupportedException_21"))
           End Set
       End Property

       Protected Overrides Function ShouldSerializeVisiblePosition() As Boolean
           Return False
       End Function

#End Region ' VisiblePosition

	Friend Overrides ReadOnly Property SelectChangeType As SelectChangeCategory
		Get
			Return SelectChangeCategory.Band
		End Get
	End Property

	''' <summary>
	''' Hidden exactly when the band's header bar is not shown.
	''' </summary>
	Friend Overrides ReadOnly Property Hidden As Boolean
		Get
			Return Not Me.Band.HeaderVisible
		End Get
	End Property

	Friend Overrides ReadOnly Property PivotOnRowScrollRegion As Boolean
		Get
			Return False
		End Get
	End Property

	' Don't bother with column scroll region here since band header doesn't span across 
	' scroll regions.
	' 
	Friend Overrides ReadOnly Property PivotOnColScrollRegion As Boolean
		Get
			Return False
		End Get
	End Property

#End Region  ' Properties

#Region "Methods"

	''' <summary>
	''' Above, Below, Top and Bottom are handed to the group header, or to the column's own
	''' header when the column has no group. The other searches walk the band's OrderedHeaders
	''' and consider only visible headers in the same exclusive column scroll region as the
	''' source column.
	''' </summary>
	Friend Overrides Function GetAdjacentColumn( sourceColumn As UltraGridColumn, searchFlags As ColumnSearchFlags, okToPivotBands As Boolean ) As UltraGridColumn
		Dim headers As HeadersCollection = Me.Band.OrderedHeaders

		If headers Is Nothing Then
			Return Nothing
		End If

		Dim columnGroup As UltraGridGroup = sourceColumn.Group, nextColumn As UltraGridColumn = Nothing, _
			columnScrollRegion As ColScrollRegion = sourceColumn.Header.ExclusiveColScrollRegion, _
			foundMyHeader As Boolean = False

		If searchFlags = ColumnSearchFlags.Above OrElse searchFlags = ColumnSearchFlags.Below _
			OrElse searchFlags = ColumnSearchFlags.Top OrElse searchFlags = ColumnSearchFlags.Bottom Then

			If columnGroup IsNot Nothing Then
				Return columnGroup.Header.GetAdjacentColumn( sourceColumn, searchFlags, okToPivotBands )
			Else
				Return sourceColumn.Header.GetAdjacentColumn( sourceColumn, searchFlags, okToPivotBands )
			End If
		End If

		For Each testHeader As HeaderBase In headers
			If testHeader.Hidden = False AndAlso testHeader.ExclusiveColScrollRegion Is columnScrollRegion Then
				' First: the first header that yields a column wins.
				If searchFlags = ColumnSearchFlags.First Then
					nextColumn = testHeader.GetFirstColumn( okToPivotBands )
					If nextColumn IsNot Nothing Then
						Exit For
					End If
				ElseIf ColumnSearchFlags.Next = searchFlags Then

					'first check to see if we already processed the header
					' in which case we can just grab the following column
					'
					If foundMyHeader Then
						nextColumn = testHeader.GetFirstColumn( okToPivotBands )
						If nextColumn IsNot Nothing Then
							Exit For
						End If
					End If
				End If

				If ( columnGroup IsNot Nothing AndAlso columnGroup.Header Is testHeader) OrElse sourceColumn.Header Is testHeader Then
					' set a flag so that if they wanted the next column, we just get
					' the next header's first column
					'
					foundMyHeader = True

					If ColumnSearchFlags.Next = searchFlags Then
						' Next first tries the following column inside the source's own
						' header. If there is none, the loop continues and the foundMyHeader
						' check takes the next header's first column.
						nextColumn = testHeader.GetNextColumn( sourceColumn, okToPivotBands )

						If nextColumn IsNot Nothing Then
							Exit For
						End If

					ElseIf ColumnSearchFlags.Previous = searchFlags Then
						' Previous: when the source header has no earlier column, the loop
						' exits with nextColumn still holding the last column of the preceding
						' visible header, recorded below on earlier passes. It is Nothing if
						' the source header comes first.
						Dim prev As UltraGridColumn = testHeader.GetPrevColumn( sourceColumn, okToPivotBands )

						If prev Is Nothing Then
							Exit For
						End If

						' Assign the value and exit
						' 
						nextColumn = prev
						Exit For
					End If
				End If

				' For Last this overwrites nextColumn on every header, so the last visible
				' header with a column decides. For Previous it records each header's last
				' column until the source header is reached; for example, headers A, B and C,
				' with the source in B and no earlier column in B, give A's last column.
				If ColumnSearchFlags.Last = searchFlags OrElse ColumnSearchFlags.Previous = searchFlags Then

					Dim last As UltraGridColumn = testHeader.GetLastColumn( okToPivotBands )
					If last IsNot Nothing Then
						nextColumn = last
					End If
				End If
			End If
		Next testHeader

		Return nextColumn

	End Function


#Region "Clone"

	''' <summary>
	''' MemberwiseClone makes a shallow copy, so the clone refers to the same band and shares
	''' any other reference fields.
	''' </summary>
	Friend Function CloneHeader() As BandHeader
		Dim header As BandHeader = DirectCast( Me.MemberwiseClone(), BandHeader )

		If header Is Nothing Then Return Nothing

		Return header
	End Function

#End Region ' Clone

#Region "Activation"

	''' <summary>
	''' Disabled when the band's header is missing or not Enabled; otherwise ActivateOnly.
	''' </summary>
	Friend Overrides ReadOnly Property ActivationResolved As Activation
		Get
			If Me.Band.Header Is Nothing OrElse Me.Band.Header.Enabled = False Then
				Return Activation.Disabled
			End If

			Return Activation.ActivateOnly
		End Get
	End Property

	''' <summary>
	''' With no selection strategy, CanSelectAt always False and an empty ApplySelection, the
	''' band header bar takes no part in selection.
	''' </summary>
	Friend Overrides ReadOnly Property SelectionStrategyDefault As ISelectionStrategy
		Get
			Return Nothing
		End Get
	End Property

#End Region ' Activation

	Friend Overrides Function CanSelectAt( dropTarget As DropTarget, point As Point ) As Boolean
           Return False
       End Function

       Friend Overrides Sub ApplySelection(ByRef currentSelection As Selected, ByVal ctrlKeyDown As Boolean, ByVal shiftKeyDown As Boolean, ByVal oldSelected As Selected)

       End Sub

#End Region

   End Class
