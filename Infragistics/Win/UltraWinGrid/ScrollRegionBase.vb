#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinScrollBar
Imports Infragistics.Shared
Imports Infragistics.Win
Imports System.Runtime.Serialization
Imports Infragistics.Shared.Serialization

#End Region ' Imports

#Region "ScrollRegionBase Class"

''' <summary>
''' The common properties and methods of the grid's scroll regions.
''' </summary>
Public MustInherit Class ScrollRegionBase
	Inherits Infragistics.Shared.SubObjectBase

	Friend LastScrollEventType As ScrollEventType

	''' <summary>
	''' Subtracted from the stored _cachedScrollOrigin by CachedScrollOrigin, so derived classes
	''' keep the cached origin with this amount added. For example, a stored value of
	''' CachedOriginOffset + 50 reads back as 50.
	''' </summary>
	Friend Shared ReadOnly CachedOriginOffset As Integer = 1073741824

	#Region "Constructor"

	Friend Sub New()
	End Sub

	#End Region ' Constructor

	#Region "Layout"

	''' <summary>
	''' The Layout object to which this scroll region belongs.
	''' </summary>
	<Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public ReadOnly Property Layout() As UltraGridLayout
		Get
			' A region has no Layout until SetCollection has given it a collection. Members
			' that use Me.Layout without checking, such as InvalidateRect and
			' ScrollbarResolved, need that to have happened first.
			If Me._collection IsNot Nothing Then
				Return Me._collection.Layout
			Else
				Return Nothing
			End If
		End Get
	End Property

	#End Region 'Layout

	#Region "ClonedFrom"

	''' <summary>
	''' Returns the scroll region from which this scroll region was cloned.
	''' </summary>
	Protected ReadOnly Property ClonedFrom() As ScrollRegionBase
		Get
			Return Me.clonedFromRegion
		End Get
	End Property

	''' <summary>
	''' Returns true if this region is cloned from another region object. False otherwise.
	''' </summary>
	Public ReadOnly Property IsClone() As Boolean
		Get
			' Any region whose clonedFromRegion is set counts as a clone. Clones pass
			' IsFirstVisibleRegion, IsLastVisibleRegion and ScrollbarResolved on to that
			' region.
			Return Not (Nothing Is Me.clonedFromRegion)
		End Get
	End Property

	#End Region ' ClonedFrom

	#Region "OnScroll"

	''' <summary>
	''' Both wrappers call ProcessScrollCore with its last flag False. ProcessScrollDefault also
	''' always asks for row activation, while ProcessScroll leaves that choice to the caller.
	''' </summary>
	Friend Function ProcessScroll(ByVal info As ScrollBarInfo, ByVal type As ScrollEventType, ByVal fActivateRowIfNeeded As Boolean) As Boolean
		Return Me.ProcessScrollCore(info, type, fActivateRowIfNeeded, False)
	End Function

	Friend Function ProcessScrollDefault(ByVal info As ScrollBarInfo, ByVal type As ScrollEventType) As Boolean
		Return Me.ProcessScrollCore(info, type, True, False)
	End Function

	''' <summary>
	''' Handles the scroll bar's own Scroll event, which the ScrollBarInfo getter attaches. The
	''' region may change the scroll bar value while processing. Copying it back into e.NewValue
	''' afterwards makes the scroll bar settle on the region's value rather than the value the
	''' user dragged to.
	''' </summary>
	Friend Sub OnScrollBarScroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
		' The scroll bar value is set before the scroll is processed and read back afterwards.
		Me._scrollBarInfo.Value = e.NewValue

		' InOnScroll reports this flag so that other code can tell a scroll started by the
		' scroll bar. The Finally clears it even when processing throws.
		Me._inOnScroll = True
		Try
			Me.ProcessScrollDefault(CType(sender, ScrollBarInfo), e.Type)
		Finally
			Me._inOnScroll = False
		End Try

		e.NewValue = Me._scrollBarInfo.Value
	End Sub

	''' <summary>
	''' Returns the ScrollBarInfo object associated with this region.
	''' </summary>
	''' <remarks><p class="body">The ScrollBarInfo class wraps ScrollBar control. This property provides
	''' access to the ScrollBarInfo object. It creates a new one if the
	''' one doesn't exist yet.</p></remarks>
	Friend ReadOnly Property ScrollBarInfo() As ScrollBarInfo
		Get
			' Created lazily, and only once per instance, so the Scroll handler is attached a
			' single time. IsVerticalScrollbar is abstract and fixes the orientation here, so
			' a derived class must be able to answer it on first access. When there is no
			' Layout, the bar has no owning control and keeps its own ScrollBarLook and
			' PriorityScrolling.
			If Me._scrollBarInfo Is Nothing Then
				Dim ctrl As UltraControlBase = Nothing
				If Not Nothing Is Me.Layout Then
					ctrl = Me.Layout.Grid
				End If

				If Me.IsVerticalScrollbar Then
					Me._scrollBarInfo = New ScrollBarInfo(ctrl, Orientation.Vertical, CType(Nothing, AppearancesCollection))
				Else
					Me._scrollBarInfo = New ScrollBarInfo(ctrl, Orientation.Horizontal, CType(Nothing, AppearancesCollection))
				End If

				If Not Nothing Is Me.Layout Then
					Me._scrollBarInfo.ScrollBarLook = Me.Layout.ScrollBarLook
				End If

				AddHandler Me._scrollBarInfo.Scroll, AddressOf Me.OnScrollBarScroll

				Me._scrollBarInfo.AutoDisable = True

				If Not Nothing Is Me.Layout Then
					Me._scrollBarInfo.PriorityScrolling = Me.Layout.PriorityScrolling
				End If
			End If

			Return Me._scrollBarInfo
		End Get
	End Property

	''' <summary>
	''' Lets callers test for the scroll bar without the ScrollBarInfo getter creating one as a
	''' side effect.
	''' </summary>
	Friend ReadOnly Property HasScrollBarInfo() As Boolean
		Get
			Return Not Nothing Is Me._scrollBarInfo
		End Get
	End Property

	#End Region ' OnScroll

	#Region "OnDispose"

	''' <summary>
	''' Detaching the handler before disposing keeps the disposed bar from calling back into
	''' this region. Setting the field to Nothing means a later ScrollBarInfo access builds a
	''' new bar.
	''' </summary>
	Protected Overrides Sub OnDispose()
		If Not Nothing Is Me._scrollBarInfo Then
			RemoveHandler Me._scrollBarInfo.Scroll, AddressOf Me.OnScrollBarScroll
			Me._scrollBarInfo.Dispose()
			Me._scrollBarInfo = Nothing
		End If
	End Sub

	#End Region ' OnDispose

	#Region "Origin"

	''' <summary>
	''' Indicates the position of the left edge of the ScrollRegion inside the DataArea.
	''' </summary>
	''' <value>
	''' <p class="body">Measured in pixels, the ScrollRegion.Origin point corresponds to the top left corner of the ScrollRegion object. The Origin property indicates the distance, in pixels, from the left edge of the DataArea to the left border of this ScrollRegion object.</p>
	''' <p class="body"><b>Note : </b>Depending on the direction of the ScrollRegion this is measured from top to it's bottom.</p>
	''' </value>
	''' <seealso cref="Extent"></seealso>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property Origin() As Int32
		Get
			Return Me._origin
		End Get
		Set(ByVal Value As Int32)
			' A plain store with no resize, unlike SetOriginAndExtent, which also calls
			' Resize.
			Me._origin = Value
		End Set
	End Property

	#End Region ' Origin

	#Region "SerializeProperties"

	''' <summary>
	''' Serializes the objects properties into the SerializationInfo.
	''' </summary>
	''' <param name="info">The SerializationInfo into which to serialize this object.</param>
	''' <param name="context">The StreamingContext for this serialization</param>
	Friend Sub SerializeRegion(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		' Fixes the assembly name recorded in the stream, so types resolve against that name
		' on load whatever assembly wrote them.
		info.AssemblyName = "Infragistics.Win.UltraWinGrid"

		' Hidden, Scrollbar and SizingMode are written only when they differ from their
		' defaults. Extent is always written, and the tag is added last.
		If Me.ShouldSerializeHidden() Then
			Utils.SerializeProperty(info, "Hidden", Me._hidden)
		End If

		If Me.ShouldSerializeScrollbar() Then
			Utils.SerializeProperty(info, "Scrollbar", Me.Scrollbar)
		End If

		If Me.ShouldSerializeSizingMode() Then
			Utils.SerializeProperty(info, "SizingMode", Me.SizingMode)
		End If

		Utils.SerializeProperty(info, "Extent", Me._extent)

		MyBase.SerializeTag(info)
	End Sub

	#End Region 'SerializeProperties

	#Region "Collection"

	Friend Sub SetCollection(ByVal value As ScrollRegionsCollectionBase)
		Me._collection = value
	End Sub

	Friend ReadOnly Property Collection() As ScrollRegionsCollectionBase
		Get
			Return Me._collection
		End Get
	End Property

	#End Region ' Collection

	#Region "Extent & related properties"

	Friend Property Extent() As Int32
		Get
			Return Me._extent
		End Get
		Set(ByVal Value As Int32)
			Me._extent = Value
		End Set
	End Property

	Public ReadOnly Property IsFirstVisibleRegion() As Boolean
		Get
			' A clone is asked about its original's position in the collection. A non-clone
			' needs _collection to be set, or this line fails on a null reference.
			If Not Nothing Is Me.clonedFromRegion Then
				Return Me.clonedFromRegion.IsFirstVisibleRegion
			End If

			Return Me Is Me._collection.FirstVisibleRegion
		End Get
	End Property

	Public ReadOnly Property IsLastVisibleRegion() As Boolean
		Get
			If Not Nothing Is Me.clonedFromRegion Then
				Return Me.clonedFromRegion.IsLastVisibleRegion
			End If

			Return Me Is Me._collection.LastVisibleRegion
		End Get
	End Property

	#End Region ' Extent & related properties

	#Region "ScrollbarRect"

	Friend Property ScrollbarRect() As Rectangle
		Get
			Return Me._scrollbarRect
		End Get
		Set(ByVal Value As Rectangle)
			' The first assignment always goes through, even for Rectangle.Empty, because
			' scrollbarRectSet starts False. After that, an equal rectangle is ignored, so it
			' causes no repeated resize.
			If Me.scrollbarRectSet Then
				If Me.ScrollbarRect.Equals(Value) Then
					Return
				End If
			End If

			Me._scrollbarRect = Value
			Me.scrollbarRectSet = True

			' An empty rectangle only hides a bar that already exists and never creates one. A
			' non-empty one forces a resize so the bar takes up the new bounds.
			If Me._scrollbarRect.IsEmpty Then
				If Not Nothing Is Me._scrollBarInfo AndAlso Me._scrollBarInfo.Visible Then
					Me._scrollBarInfo.Hide()
				End If
			Else
				Me.Resize(True)
			End If
		End Set
	End Property

	#End Region ' ScrollbarRect

	#Region "Redistribute"

	' Checks whether the origin or the extent of the region has changed.
	' If so, stores the new values and forces a resize.
	'
	Friend Overridable Sub SetOriginAndExtent(ByVal origin_ As Integer, ByVal extent_ As Integer)
		' Calls Resize(False) when nothing changed and Resize(True) otherwise. For example,
		' (0, 200) followed by (0, 200) gives a non-forced resize, while (0, 200) followed by
		' (0, 180) stores 180 and forces one.
		If Me._origin = origin_ AndAlso Me._extent = extent_ Then
			Me.Resize(False)
			Return
		End If

		Me._origin = origin_
		Me._extent = extent_
		Me.Resize(True)
	End Sub

	#End Region ' Redistribute

	#Region "Hidden"

	''' <summary>
	''' Specifies the visibility of the region. Hidden regions can not be seen on the screen.
	''' </summary>
	''' <remarks>
	''' <p class="body">A Region with Hidden set to true will not be rendered and will not show any scrollbars.</p>
	''' <p class="body"><b>Note : </b>Changing the <see cref="Hidden"></see> property of the last visible region generates an error.</p>
	''' </remarks>
	Public Property Hidden() As Boolean
		Get
			Return Me._hidden
		End Get
		Set(ByVal Value As Boolean)
			If Not Value = Me._hidden Then
				' The check runs on any change, showing as well as hiding, whenever this
				' region is the collection's last visible region. The value is then left as it
				' was.
				If Me.IsLastVisibleRegion Then
					Throw New ArgumentException(Infragistics.Shared.E.cek("LE_ArgumentException_258"))
				End If
				Me._hidden = Value

				MyBase.NotifyPropChange(PropertyIds.Hidden, Nothing)
			End If
		End Set
	End Property

	''' <summary>
	''' False is the default, so only True is written out.
	''' </summary>
	Protected Function ShouldSerializeHidden() As Boolean
		Return Me._hidden
	End Function

	Public Sub ResetHidden()
		' Goes through the setter, so the same last-visible-region check applies and no change
		' is made when the value is already False.
		Me.Hidden = False
	End Sub

	#End Region ' Hidden

	#Region "RefreshRegionRectangle"

	Friend Sub InvalidateRect(ByVal rect As Rectangle)
		' Only the layout shown on screen repaints. For any other layout the call is a no-op.
		If Not Me.Layout.IsDisplayLayout Then
			Return
		End If

		' Clips the requested rectangle to this region's Rect before invalidating. For
		' example, rect (0,0,100,100) against Rect (50,0,200,100) invalidates (50,0,50,100),
		' and a rectangle that does not overlap at all invalidates nothing.
		If rect.IntersectsWith(Me.Rect) Then
			rect.Intersect(Me.Rect)
			Me.Layout.Grid.ControlForGridDisplay.Invalidate(rect)
		End If
	End Sub

	#End Region ' RefreshRegionRectangle

	#Region "RefreshRegionRect"

	Friend Sub InvalidateRegion()
		If Not Me.Layout.IsDisplayLayout Then
			Return
		End If

		' Repaints the whole region rectangle in the control that displays the grid, under the
		' same display-layout condition as InvalidateRect.
		Me.Layout.Grid.ControlForGridDisplay.Invalidate(Me.Rect)
	End Sub

	#End Region ' RefreshRegionRect

	#Region "Scrollbar"

	''' <summary>
	''' Returns true if any property of the ScrollRegion needs to be serialized.
	''' </summary>
	Public Overridable Function ShouldSerialize() As Boolean
		' True as soon as any one of the same non-default checks that SerializeRegion uses is
		' true. Extent is left out even though SerializeRegion always writes it.
		Return Me.ShouldSerializeHidden() OrElse Me.ShouldSerializeScrollbar() OrElse Me.ShouldSerializeSizingMode() OrElse MyBase.ShouldSerializeTag()
	End Function

	''' <summary>
	''' Resets the ScrollRegion object's properties to their default values.
	''' </summary>
	Public Overridable Sub Reset()
		Me.ResetHidden()
		Me.ResetScrollbar()
		Me.ResetSizingMode()
		MyBase.ResetTag()
	End Sub

	''' <summary>
	''' Gets or sets the presence of a scrollbar in this ScrollRegion.
	''' </summary>
	Public Property Scrollbar() As Scrollbar
		Get
			Return Me._scrollbar
		End Get
		Set(ByVal Value As Scrollbar)
			' Validation and change notification both happen only when the value actually
			' changes. Assigning the current value never throws and never notifies.
			If Not Value = Me._scrollbar Then

				' Validate the value passed into the property.
				'
				If Not [Enum].IsDefined(GetType(Scrollbar), Value) Then
					Throw New ArgumentException(Infragistics.Shared.E.cek("LE_ArgumentException_259"))
				End If

				Me._scrollbar = Value

				MyBase.NotifyPropChange(PropertyIds.Scrollbar, Nothing)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeScrollbar() As Boolean
		Return Not Infragistics.Win.UltraWinGrid.Scrollbar.Default = Me._scrollbar
	End Function

	Public Sub ResetScrollbar()
		Me.Scrollbar = Infragistics.Win.UltraWinGrid.Scrollbar.Default
	End Sub

	#End Region ' Scrollbar

	#Region "SizingMode"

	''' <summary>
	''' Deteremines proportionate scaling of a ScrollRegion when the grid is resized.
	''' </summary>
	Public Property SizingMode() As Infragistics.Win.UltraWinGrid.SizingMode
		Get
			Return Me._sizingMode
		End Get
		Set(ByVal value As Infragistics.Win.UltraWinGrid.SizingMode)
			' Like Scrollbar, this is validated only on change, and listeners are told through
			' NotifyPropChange with PropertyIds.SizingMode.
			If Not value = Me._sizingMode Then

				'	Validate the value passed into the property.
				'
				If Not [Enum].IsDefined(GetType(Infragistics.Win.UltraWinGrid.SizingMode), value) Then
					Throw New ArgumentException(Infragistics.Shared.E.cek("LE_ArgumentException_260"))
				End If

				Me._sizingMode = value

				MyBase.NotifyPropChange(PropertyIds.SizingMode, Nothing)
			End If
		End Set
	End Property

	Protected Function ShouldSerializeSizingMode() As Boolean
		' Free is the default, so any other mode is written out and ResetSizingMode returns to
		' Free.
		Return Me._sizingMode <> Infragistics.Win.UltraWinGrid.SizingMode.Free
	End Function

	Public Sub ResetSizingMode()
		Me.SizingMode = Infragistics.Win.UltraWinGrid.SizingMode.Free
	End Sub

	#End Region ' SizingMode

	#Region "ShowScrollbar"

	''' <summary>
	''' Set the visibility of the ScrollBarInfo object.
	''' </summary>
	''' <param name="show">Shows the ScrollbarInfo if true otherwise hides it</param>
	''' <param name="resetScrollInfo">Parameter to reset scrollinfo object if true. If False do not reset scrollinfo object.</param>
	Protected Sub ShowScrollbar(ByVal show As Boolean, ByVal resetScrollInfo As Boolean)
		' Uses the ScrollBarInfo property rather than the field, so hiding a bar that was
		' never created still creates it first.
		If show Then
			Me.ScrollBarInfo.Show()
		Else
			Me.ScrollBarInfo.Hide()
		End If

		If resetScrollInfo Then
			Me.ResetScrollInfo()
		End If
	End Sub

	Protected ReadOnly Property ScrollbarResolved() As Scrollbar
		Get
			' A clone always follows its original's resolved setting and ignores its own
			' Scrollbar value.
			If Me.IsClone Then
				Return Me.ClonedFrom.ScrollbarResolved
			End If

			' An explicit Scrollbar setting is returned unchanged. A Default setting is mapped
			' from the layout's resolved Scrollbars. For example, with Default and
			' Scrollbars.Vertical, a horizontal region resolves to Hide and a vertical one to
			' Show, while Automatic gives ShowIfNeeded for either orientation.
			If Infragistics.Win.UltraWinGrid.Scrollbar.Default = Me.Scrollbar Then
				Select Case Me.Layout.ScrollbarsResolved
					Case Scrollbars.None
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
					Case Scrollbars.Vertical
						If Me.IsVerticalScrollbar Then
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
						Else
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
						End If
					Case Scrollbars.Horizontal
						If Me.IsVerticalScrollbar Then
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Hide
						Else
							Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
						End If
					Case Scrollbars.Both
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
					Case Scrollbars.Automatic
						Return Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded
					Case Else
						Return Infragistics.Win.UltraWinGrid.Scrollbar.Show
				End Select
			End If

			Return Me.Scrollbar
		End Get
	End Property

	#End Region ' ShowScrollbar

	#Region "ExclusiveItems"

	Friend ReadOnly Property ExclusiveItems() As HeadersCollection
		Get
			' The collection is created on first access. Use HasExclusiveItems to test for
			' items without creating an empty collection.
			If Nothing Is Me._exclusiveItems Then
				Me._exclusiveItems = New HeadersCollection(0)
			End If

			Return Me._exclusiveItems
		End Get
	End Property

	#End Region ' ExclusiveItems

	#Region "HasExclusiveItems"

	Friend ReadOnly Property HasExclusiveItems() As Boolean
		Get
			' False both when the collection was never created and when it exists but is
			' empty.
			Return Not Nothing Is Me._exclusiveItems AndAlso Me._exclusiveItems.Count > 0
		End Get
	End Property

	#End Region ' HasExclusiveItems

	#Region "RequiresRegeneration"

	Friend Function RequiresRegeneration() As Boolean
		' The non-forced form of RequiresRegenerationCore.
		Return Me.RequiresRegenerationCore(False)
	End Function

	#End Region ' RequiresRegeneration

	#Region "CanScrollbarBeShown"

	Friend ReadOnly Property CanScrollbarBeShown() As Boolean
		Get
			' ShowIfNeeded counts as showable, so True here means the bar may appear, not that
			' it is visible now. Only Hide returns False.
			Select Case Me.ScrollbarResolved
				Case Infragistics.Win.UltraWinGrid.Scrollbar.Show, Infragistics.Win.UltraWinGrid.Scrollbar.ShowIfNeeded
					Return True
				Case Infragistics.Win.UltraWinGrid.Scrollbar.Hide
					Return False
				Case Else ' Scrollbar.Default
					Return True
			End Select
		End Get
	End Property

	#End Region ' CanScrollbarBeShown

	#Region "Private / Friend Vars"

	Private _scrollbar As Scrollbar
	Private _sizingMode As Infragistics.Win.UltraWinGrid.SizingMode

	Protected _scrollbarRect As Rectangle
	Protected _cachedScrollOrigin As Integer
	Protected extentLastResize As Integer

	Protected _collection As ScrollRegionsCollectionBase = Nothing

	' Def' of Hidden is FALSE
	Private _hidden As Boolean = False

	' Def' of Origin and Extent is 0 (zero).
	Private _origin As Integer = 0
	Private _extent As Integer = 0

	' Def' of Headers Collection is NULL.
	Private _exclusiveItems As HeadersCollection = Nothing

	Protected scrollbarRectSet As Boolean = False

	Protected scrollbarPositionDirty As Boolean = False

	Protected regenerating As Boolean = False

	Protected originCached As Boolean = False

	Protected scrolling As Boolean = False
	Protected regeneratedDuringScrolling As Boolean = False

	Protected eventInterrupted As Boolean = False
	Protected dirtyGridElement As Boolean = False

	Protected _scrollBarInfo As ScrollBarInfo = Nothing

	Protected clonedFromRegion As ScrollRegionBase = Nothing

	''' <summary>
	''' Set only while OnScrollBarScroll is processing a scroll bar event.
	''' </summary>
	Private _inOnScroll As Boolean = False

	Friend ReadOnly Property InOnScroll() As Boolean
		Get
			Return Me._inOnScroll
		End Get
	End Property

	#End Region ' Private / Friend Vars

	#Region "Abstract Properties"

	''' <summary>
	''' Read the first time ScrollBarInfo is accessed to choose the bar's orientation, and by
	''' ScrollbarResolved to map the layout's Vertical and Horizontal settings.
	''' </summary>
	Protected MustOverride ReadOnly Property IsVerticalScrollbar() As Boolean

	Public MustOverride ReadOnly Property Rect() As Rectangle

	#End Region ' Abstract Properties

	#Region "Abstract Methods"

	''' <summary>
	''' The scroll work that ProcessScroll, ProcessScrollDefault and, through them,
	''' OnScrollBarScroll all end up in.
	''' </summary>
	Friend MustOverride Function ProcessScrollCore(ByVal info As ScrollBarInfo, ByVal type As ScrollEventType, ByVal fActivateRowIfNeeded As Boolean, ByVal flag As Boolean) As Boolean

	Protected MustOverride Sub ResetScrollInfo()

	Friend MustOverride Sub RegenerateRegion()

	Friend MustOverride Function RequiresRegenerationCore(ByVal force As Boolean) As Boolean

	''' <summary>
	''' The force argument is True when origin, extent or scroll bar rectangle changed, and
	''' False when SetOriginAndExtent saw no change.
	''' </summary>
	Friend MustOverride Sub Resize(ByVal force As Boolean)

	#End Region ' Abstract Methods

	#Region "CachedScrollOrigin"

	Friend ReadOnly Property CachedScrollOrigin() As Integer
		Get
			' Removes the offset that derived classes add when they store the origin, giving
			' the real scroll origin.
			Return Me._cachedScrollOrigin - CachedOriginOffset
		End Get
	End Property

	#End Region ' CachedScrollOrigin

	#Region "BrushOrigin"

	Friend ReadOnly Property BrushOrigin() As Integer
		Get
			' Computed from the stored value, offset included, not from CachedScrollOrigin.
			' For example, a stored value of 13 gives 5 here and 1 for PenOrigin. Because
			' Visual Basic's Mod takes the sign of the dividend, a negative stored value gives
			' a result of zero or below.
			Return Me._cachedScrollOrigin Mod 8
		End Get
	End Property

	#End Region ' BrushOrigin

	#Region "PenOrigin"

	Friend ReadOnly Property PenOrigin() As Integer
		Get
			' Uses the same raw stored value as BrushOrigin, so the result is 0 or 1 for
			' non-negative values, and 0 or -1 for negative ones.
			Return Me._cachedScrollOrigin Mod 2
		End Get
	End Property

	#End Region ' PenOrigin

End Class

#End Region ' ScrollRegionBase Class
