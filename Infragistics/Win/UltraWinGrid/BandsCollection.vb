#Region "Usings..."
Imports System.Collections
Imports Infragistics.Shared.Serialization

Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Runtime.Serialization

#End Region

''' <summary>
''' A collection of UltraGridBand objects. These objects represent a band associated with an UltraGrid control.
''' </summary>
''' <remarks>
''' <p class="body">
''' The UltraGridBands collection stores the UltraGridBand objects associated with an UltraGrid control. You can access this object through the <b>UltraGridLayout.Bands</b> property.
''' </p>
''' </remarks>
<Editor(GetType(BandsCollectionUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
TypeConverter(GetType(BandsCollectionConverter)), _
Serializable()> _
Public Class BandsCollection
	Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase
	Implements ISerializable


#Region "Constructor"

	''' <summary>
	''' The deserialization constructor leaves _layout as Nothing; AttachLayout or
	''' InitializeLayout can later replace it.
	''' </summary>
	Public Sub New(ByVal layout As UltraGridLayout)
		Me._layout = layout
	End Sub

	''' <summary>
	''' Disposal goes through ClearBands, which detaches every band's children and event
	''' handlers before emptying the list.
	''' </summary>
	Protected Overrides Sub OnDispose()
		Me.ClearBands()
	End Sub

#End Region

#Region "ToString"

	Public Overrides Function ToString() As String
		Return String.Empty
	End Function

#End Region

	''' <summary>
	''' False outside the OutlookGroupBy band view style. Otherwise True as soon as any band
	''' that is not hidden reports group-by sort columns, and False for an empty collection.
	''' </summary>
	Friend ReadOnly Property HasGroupBySortColumns() As Boolean
		Get

			If Me.Layout.ViewStyleBand <> ViewStyleBand.OutlookGroupBy Then Return False

			For i As Integer = 0 To Me.Count - 1
				If Not Me(i).HiddenResolved AndAlso Me(i).HasGroupBySortColumns Then Return True
			Next

			Return False
		End Get
	End Property

	''' <summary>
	''' Runs in dependent passes over the non-hidden bands in index order: link each band to the
	''' previous visible one, realign the columns of non-card bands, run CategorizedLayout,
	''' optionally auto-size the columns, then measure. The result is the largest origin plus
	''' extent, so bands at 0 + 300 and 20 + 350 give 370; it is zero when every band is hidden.
	''' </summary>
	Friend Function RecalculateBandLayout() As Integer
		Dim result As Integer = 0
		Dim prevBand As UltraGridBand = Nothing

           Dim i As Integer

		For i = 0 To Me.Count - 1
			Dim band As UltraGridBand = Me(i)
			If Not band.HiddenResolved Then
				' prevBand is Nothing for the first visible band, so that band gets no
				' previous band.
				band.SetPrevVisibleBand( prevBand )
				prevBand = band
			End If
		Next i

		' Create band headers after finding out the previous visible band
		' of every band or the layout would screw up
           For i = 0 To Me.Count - 1
               Dim band As UltraGridBand = Me(i)
               If Not band.HiddenResolved AndAlso Not band.CardView Then
                   band.ReAlignColumns()
               End If
           Next i

           For i = 0 To Me.Count - 1
               Dim band As UltraGridBand = Me(i)
               If Not band.HiddenResolved Then
                   band.CategorizedLayout()
               End If
           Next i

		' Auto-sizing comes after every band is realigned and laid out and before any extents
		' are read, so the measured result reflects the fitted widths.
		If Me._layout.AutoFitColumns Then
			Me._layout.ViewStyleImpl.AutoSizeColumns()
		End If

		' Calculate the maximum extent of all the root level bands.
		'
		For i = 0 To Me.Count - 1
			Dim band As UltraGridBand = Me(i)
			If Not band.HiddenResolved Then
				Dim ext As Integer = band.GetOrigin() + band.GetExtent()
				If ext > result Then
					result = ext
				End If

				' In single band view, only the first visible band is measured.
				If Me.Layout.ViewStyle = ViewStyle.SingleBand Then
					Exit For
				End If
			End If
		Next i

		Return result
	End Function


	''' <summary>
	''' Chooses how much to invalidate based on the property that changed. Header, auto-preview
	''' and caption changes dirty the visible rows and the grid element. Indentation, card view,
	''' groups, hidden and level count also dirty all rows, and some of them mark the
	''' synchronized column lists dirty. Every change, including unknown ones, is then forwarded
	''' as a Band property change.
	''' </summary>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As Infragistics.Shared.PropChangeInfo)
		If TypeOf propChange.PropId Is PropertyIds Then
			Select Case DirectCast(propChange.PropId, PropertyIds)
				Case _
				 PropertyIds.AutoPreviewEnabled, _
				 PropertyIds.AutoPreviewField, _
				 PropertyIds.AutoPreviewMaxLines, _
				 PropertyIds.ColHeaderLines, _
				 PropertyIds.ColHeadersVisible, _
				 PropertyIds.Expandable, _
				 PropertyIds.GroupHeaderLines, _
				 PropertyIds.GroupHeadersVisible, _
				 PropertyIds.HeaderVisible, _
				 PropertyIds.SummaryFooterCaption

					Me._layout.RowScrollRegions.DirtyAllVisibleRows()
					Me._layout.DirtyGridElement( True )

				Case PropertyIds.AddButtonCaption

					Me._layout.DirtyGridElement( False )

				' A Columns change dirties nothing here and is only forwarded.
				Case PropertyIds.Columns

				Case _
				 PropertyIds.Indentation

					Me._layout.DirtyGridElement( True )

					If Me._layout.GetRows( True ) IsNot Nothing Then
						Me._layout.GetRows( False ).DirtyAllRows()
					End If

				Case _
				 PropertyIds.CardView _
				 , PropertyIds.Groups _
				 , PropertyIds.Hidden

					' Rather than dirty just the sortedcols, dirty all the
					' views that depend upon the ordering
					'
					Me._layout.SynchronizedColListsDirty = True

					Me._layout.DirtyGridElement( True )

					If Me._layout.GetRows( True ) IsNot Nothing Then
						Me._layout.GetRows( False ).DirtyAllRows()
					End If

				Case PropertyIds.LevelCount

					Me._layout.DirtyChildBandOrigins( Nothing )

					Me._layout.SynchronizedColListsDirty = True

					' Also when level count changes some columns at the deeper level may go invisible
					' causing the rows to disappear so use DirtyGridElement.
					'
					Me._layout.DirtyGridElement( True )

					If Me._layout.GetRows( True ) IsNot Nothing Then
						Me._layout.GetRows( False ).DirtyAllRows()
					End If

				' Other band properties, and changes whose id is not a PropertyIds value, only
				' dirty the grid element with False.
				Case Else

					Me._layout.DirtyGridElement( False )
			End Select
		Else
			Me._layout.DirtyGridElement( False )
		End If

		Me.NotifyPropChange(PropertyIds.Band, propChange)
	End Sub

#Region "IsReadonly"

	''' <summary>
	''' Read-only to outside callers; the members shown here add bands through InternalAdd
	''' instead.
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return True
		End Get
	End Property

#End Region ' IsReadOnly

#Region "Item"

	Public Default ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
		Get
			Return DirectCast( MyBase.GetItem( index ), UltraGridBand )
		End Get
	End Property

#Region "Band from Key"

	''' <summary>
	''' Returns a reference to an object.
	''' </summary>
	''' <param name="key">A String expression equal to an UltraGridBand object's key value.</param>
	''' <remarks>
	''' Item is the default property for bands. Therefore, you can use syntax such as the following to reference an UltraGridByand object from the UltraGridBands collection using either its position or its Key property value:
	''' <code>
	''' Dim oBand1 As UltraGridBand
	''' Dim oBand2 As UltraGridBand
	''' Set oBand1 = oBands(0)
	''' Set oBand2 = oBands(&quot;ABandKey&quot;)
	''' </code>
	''' <para class="body">Note that the Key value must exactly match the value of the key you are retrieving. </para>
	''' </remarks>
	Public Default ReadOnly Property Item(ByVal key As String) As UltraGridBand
		Get
			' Duplicate keys are allowed (see AllowDuplicateKeys), so a key can match more
			' than one band.
			Return DirectCast(MyBase.GetItem( key ), UltraGridBand)
		End Get
	End Property

#End Region

#End Region


#Region "Public Properties"


#Region "...OriginsDirty"

	<Browsable(False), _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property OriginsDirty() As Boolean
		Get
			Return _originsDirty
		End Get
	End Property

	Public Sub DirtyOrigins()
		Me._originsDirty = True
	End Sub

#End Region

#Region "...Extent"

	Public ReadOnly Property Extent() As Integer
		Get
			Return _extent
		End Get
	End Property

#End Region


#Region "Layout"

	<Browsable(False), _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Layout() As UltraGridLayout
		Get
			Return Me._layout
		End Get
	End Property


#End Region

#End Region

#Region "Private/Internal Methods"

#Region ".NET Collection Support"

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
	 Browsable(False)> _
	Protected Overrides ReadOnly Property InitialCapacity() As Integer
		Get
			Return Me._initialCapacity
		End Get
	End Property

	<Browsable(False), _
	 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Overrides Property All() As Object()
		Get
			Return MyBase.All
		End Get
		Set(ByVal Value As Object())
			Throw New NotSupportedException
		End Set
	End Property

	Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Reuses a band from exclude whose ParentColumn is excludeColumn, clearing that slot so
	''' the same band cannot be taken twice. Otherwise it builds a new band from the layout,
	''' band and excludeColumn. Either way the result is subscribed for property changes and
	''' appended.
	''' </summary>
	Friend Function CreateOrReuseBand( band As UltraGridBand, excludeColumn As UltraGridColumn, ByVal exclude As UltraGridBand() ) As UltraGridBand
		Dim result As UltraGridBand = Nothing

		If (exclude IsNot Nothing) Then
			Dim i As Integer
			For i = 0 To exclude.Length - 1
				If (exclude(i) IsNot Nothing) AndAlso exclude(i).ParentColumn Is excludeColumn Then
					result = exclude(i)
					exclude(i) = Nothing
					Exit For
				End If
			Next i
		End If

		If (result Is Nothing) Then
			result = New UltraGridBand(Me._layout, band, excludeColumn)
		End If

		AddHandler result.SubObjectPropChanged, Me.SubObjectPropChangeHandler

		MyBase.InternalAdd( result )
		Return result
	End Function


	''' <summary>
	''' Strips every band after index 0: each one is detached from its children and
	''' unsubscribed, then all are removed in one RemoveRange. For example, 4 bands give an
	''' array of 3 holding the former items 1 to 3, leaving only the first band. Returns Nothing
	''' when there are 0 or 1 bands.
	''' </summary>
	Friend Function DetachChildBands() As UltraGridBand()
		Dim result As UltraGridBand() = Nothing

		If MyBase.Count > 1 Then

			' An upper bound of Count - 2 gives Count - 1 elements.
			result = New UltraGridBand( Me.Count - 1 - 1 ) {}
			Dim i As Integer
			For i = 0 To result.Length - 1
				result(i) = Me(i + 1)
				result( i ).DetachChildren()
				RemoveHandler result( i ).SubObjectPropChanged, Me.SubObjectPropChangeHandler
			Next i

			MyBase.List.RemoveRange( 1, Me.Count - 1 )
		End If

		Return result
	End Function

#End Region ' .NET Collection Support

#Region "Clear"

	''' <summary>
	''' Every band is detached and unsubscribed before the list is cleared, so no removed band
	''' still raises changes into this collection.
	''' </summary>
	Friend Sub ClearBands()
		Dim band As UltraGridBand
		Dim en As BandEnumerator = Me.GetEnumerator

		While en.MoveNext
			band = en.Current
			band.DetachChildren()
			RemoveHandler band.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End While

		MyBase.InternalClear()
	End Sub

#End Region


	''' <summary>
	''' Dirties every band's metrics, and all rows as well unless the layout is initializing all
	''' sub items.
	''' </summary>
	Friend Sub RefreshBands()
		For a As Integer = 0 To Me.Count - 1
			Me( a ).DirtyMetrics()
		Next a

           If (Me._layout.InitializingAllSubItems = False) Then
               Me._layout.GetRows( True ).DirtyAllRows()
           End If

	End Sub

	Friend Sub ResetBandState()
		For a As Integer = 0 To Me.Count - 1
			Me( a ).DirtyBandHeaders()
		Next a
	End Sub


	Public Shadows Function GetEnumerator() As BandEnumerator
		Return New BandEnumerator( Me )
	End Function

#Region "Serialization/Deserialization"

	''' <summary>
	''' Without a PropertyCategories context all categories are assumed, since -1 has every bit
	''' set; when the Bands bit is missing nothing is written. Otherwise a Count entry is
	''' written, then each band under its index as name, then the tag.
	''' </summary>
	Private Sub ISerializable_GetObjectData( info As SerializationInfo, context As StreamingContext ) Implements ISerializable.GetObjectData
		info.AssemblyName = "Infragistics.Win.UltraWinGrid"

		Dim propCat As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast( context.Context, PropertyCategories ), CType( -1, PropertyCategories ))
		If (propCat And PropertyCategories.Bands) = 0 Then

			Return
		End If


		Utils.SerializeProperty( info, "Count", MyBase.Count )
		For i As Integer = 0 To Me.Count - 1
			Utils.SerializeProperty( info, i.ToString(), Me( i ) )
		Next i

		MyBase.SerializeTag( info )
	End Sub

	''' <summary>
	''' Mirrors GetObjectData: when the context excludes Bands, the collection stays empty.
	''' Bands are added in the order the entries come back, and Count only raises the initial
	''' capacity, never below 5. The layout stays Nothing until AttachLayout or
	''' InitializeLayout.
	''' </summary>
	Friend Sub New( info As SerializationInfo, context As StreamingContext )
		Dim propCat As PropertyCategories = If(TypeOf context.Context Is PropertyCategories, DirectCast( context.Context, PropertyCategories ), CType( -1, PropertyCategories ))
		If (propCat And PropertyCategories.Bands) = 0 Then

			Return
		End If

		Me._layout = Nothing


		For Each entry As SerializationEntry In info

			If entry.ObjectType Is GetType( UltraGridBand ) Then
				Dim band As UltraGridBand = DirectCast(Utils.DeserializeProperty( entry, GetType( UltraGridBand ), Nothing ), UltraGridBand)
				If (band IsNot Nothing) Then
					MyBase.InternalAdd( band )
				End If
			Else
                   Select Case entry.Name
                       Case "Count"
                           Me._initialCapacity = Math.Max(Me._initialCapacity, _
                               (CInt(Utils.DeserializeProperty(entry, GetType(Integer), Me._initialCapacity))))

                       Case "Tag"
                           MyBase.DeserializeTag(entry)
                   End Select
			End If
		Next entry
	End Sub

#End Region

#Region "InitBandOverride"

	Friend Sub InitializeLayout( layout As UltraGridLayout )
		Me.AttachLayout( layout, False )
	End Sub

	''' <summary>
	''' Binds the layout and lets each band initialize its overrides against it. Design-time
	''' loading skips subscribing to band changes.
	''' </summary>
	Friend Sub AttachLayout( layout As UltraGridLayout, loadingFromDesignTime As Boolean )
		Me._layout = layout

		For i As Integer = 0 To Me.Count - 1
			Me( i ).InitOverride( Me._layout, loadingFromDesignTime )
			If Not loadingFromDesignTime Then
				AddHandler Me( i ).SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If
		Next i
	End Sub

#End Region

	''' <summary>
	''' Only bands that have an override get their proxy overrides initialized.
	''' </summary>
	Friend Sub ApplyOverrides()
		For i As Integer = 0 To Me.Count - 1
			If Me( i ).HasOverride Then
				Me( i ).Override.InitProxyOverrides()
			End If
		Next i
	End Sub


	''' <summary>
	''' Parent links on the source bands are first restored from ParentIndex, since both copy
	''' paths walk ParentBand. Display and print layouts keep their own bands and copy only
	''' matching ones in place, starting from the first band; they copy nothing when either side
	''' is empty or the first bands cannot be copied. Other layouts are cleared and rebuilt from
	''' the source's first band, and stay empty for an empty source.
	''' </summary>
	Friend Sub CopyFrom( bands As BandsCollection, categories As PropertyCategories )
		' The tag is copied only when the source would serialize it.
		If bands.ShouldSerializeTag() Then
			Me.tagValue = bands.Tag
		End If

           For i As Integer = 0 To bands.Count - 1
               Dim parentIndex As Integer = bands( i ).ParentIndex
               If bands( i ).ParentBand Is Nothing AndAlso parentIndex <> -1 Then
                   bands( i ).InitParentBand( bands(parentIndex) )
               End If
           Next i

		If Me.Layout.IsDisplayLayout OrElse Me.Layout.IsPrintLayout Then

			Dim currentFirstBand As UltraGridBand = If(Me.Count > 0, Me( 0 ), Nothing)
			Dim newFirstBand As UltraGridBand = If(bands.Count > 0, bands(0), Nothing)

			If Not currentFirstBand Is Nothing AndAlso Not newFirstBand Is Nothing AndAlso _
				currentFirstBand.CanCopyFrom( newFirstBand ) Then

				Me.CopyMatchingBands( bands, newFirstBand, currentFirstBand, categories )
			End If

			Return
		End If

		Me.ClearBands()

		If bands.Count < 1 Then
			Return
		End If

		Me.CopyBandHierarchy( bands, bands( 0 ), Nothing, categories )
	End Sub

	''' <summary>
	''' Copies through CopyFrom with every category into a collection bound to this same layout,
	''' so CopyFrom's display and print rules apply to it.
	''' </summary>
	Friend Function Clone() As Object
		Dim newBands As New BandsCollection( Me._layout )
		newBands.CopyFrom( Me, PropertyCategories.All )
		Return newBands
	End Function

	''' <summary>
	''' Builds bands depth first: the source band is copied and appended, then each source band
	''' whose parent is that band is copied recursively, in source order. For example, A with
	''' child B, and B with child C, yields A, B, C.
	''' </summary>
	Friend Sub CopyBandHierarchy( bands As BandsCollection, parentBandSource As UltraGridBand, parentBandDest As UltraGridBand, categories As PropertyCategories )
		Dim column As UltraGridColumn = Nothing, index As Integer
		' Root bands, and bands whose source has no parent column, get no parent column.
		' Otherwise the destination parent's column at the source parent column's index is used.
		If parentBandDest IsNot Nothing AndAlso parentBandSource.ParentColumn IsNot Nothing Then
			' look for the parent column by the index of the source's parent column
			index = parentBandSource.ParentColumn.Index

			If index >= 0 Then
				column = parentBandDest.Columns( index )
			End If
		End If

		Dim band As New UltraGridBand( Me._layout, parentBandDest, column )

		band.CopyFromHelper( parentBandSource, categories )

		' Add bands in the order retrieved so that the indices of the collection
		' map to the indices in bands.
		'
		MyBase.InternalAdd( band )

		For i As Integer = 0 To bands.Count - 1
			If bands( i ).ParentBand Is parentBandSource Then
				Me.CopyBandHierarchy( bands, bands( i ), band, categories )
			End If
		Next i
	End Sub

       ''' <summary>
       ''' Copies settings into the existing bandDest. Then, for each destination child of
       ''' bandDest, it copies from the first source child of bandSource that the destination child
       ''' accepts. Destination bands with no match keep their settings, unmatched source bands are
       ''' ignored, and no bands are added or removed.
       ''' </summary>
       Friend Sub CopyMatchingBands(ByVal bands As BandsCollection, ByVal bandSource As UltraGridBand, ByVal bandDest As UltraGridBand, ByVal categories As PropertyCategories)
           bandDest.CopyFromHelper(bandSource, categories)

		' Search for the child band by level.
		'
           For i As Integer = 0 To Me.Count - 1
               If Me.Item(i).ParentBand Is bandDest Then
                   For j As Integer = 0 To bands.Count - 1
                       If bands(j).ParentBand Is bandSource AndAlso Me.Item(i).CanCopyFrom(bands(j)) Then
                           Me.CopyMatchingBands(bands, bands(j), Me.Item(i), categories)
                           Exit For
                       End If
                   Next
               End If
           Next
	End Sub

#End Region

#Region "Member Variables"

	Private _layout As UltraGridLayout
       ''' <summary>
       ''' Starts True, so OriginsDirty reports True on a new collection.
       ''' </summary>
       Private _originsDirty As Boolean = True
	Private _extent As Integer = 0
	''' <summary>
	''' Default capacity of 5, raised by a larger serialized Count.
	''' </summary>
	Private _initialCapacity As Integer = 5

#End Region ' Member Variables

End Class

#Region "BandsSerializer"
<Editor(GetType(BandsCollectionUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
 TypeConverter(GetType(BandsCollectionConverter))> _
Public Class BandsSerializer
	Inherits BandsCollection

	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Sub New( layout As UltraGridLayout )
		MyBase.New( layout )
	End Sub

#Region "Add"
	''' <summary>
	''' Designer-facing add: rejects Nothing and anything that is not an UltraGridBand, then
	''' appends through InternalAdd regardless of IsReadOnly.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never)> _
	Public Function Add( obj As Object ) As Integer
		If obj Is Nothing Then
			Throw New ArgumentNullException( Infragistics.Shared.SR.GetString( "LE_ArgumentNullException_22" ) )
		End If

		If Not ( TypeOf obj Is UltraGridBand ) Then
			Throw New ArgumentException( Infragistics.Shared.SR.GetString( "LE_ArgumentException_23" ) )
		End If

		Return MyBase.InternalAdd( TryCast(obj, UltraGridBand) )
	End Function

#End Region

End Class

#End Region

#Region "BandEnumerator"

   Public Class BandEnumerator
       Inherits Infragistics.Shared.DisposableObjectEnumeratorBase


#Region "Constructor"

       Public Sub New(ByVal bands As BandsCollection)

           MyBase.New(bands)

       End Sub

#End Region

#Region "Current"

       ''' <summary>
       ''' Typed view of the base enumerator's current item.
       ''' </summary>
       Public Shadows ReadOnly Property Current() As UltraGridBand
           Get
               Return DirectCast(DirectCast(Me, IEnumerator).Current, UltraGridBand)
           End Get
       End Property

#End Region

   End Class

#End Region

#Region "BandsCollectionUITypeEditor"
Public NotInheritable Class BandsCollectionUITypeEditor
	Inherits System.Drawing.Design.UITypeEditor

	''' <summary>
	''' None means the property grid shows no drop-down or dialog button for the collection.
	''' </summary>
	Public Overrides Function GetEditStyle( context As System.ComponentModel.ITypeDescriptorContext ) As System.Drawing.Design.UITypeEditorEditStyle

		Return System.Drawing.Design.UITypeEditorEditStyle.None

	End Function

End Class

#End Region
