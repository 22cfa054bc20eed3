#Region "Imports"

Imports System.ComponentModel
Imports System.Runtime.Serialization

Imports Infragistics.Shared

#End Region


#Region "ColumnFilter, ColumnFilterCollection classes"

''' <summary>
''' Holds the filter conditions applied to a single column.
''' </summary>
<Serializable()>
Public Class ColumnFilter
	Inherits Infragistics.Shared.KeyedSubObjectBase
	Implements System.Runtime.Serialization.ISerializable

#Region "Data Members"

	''' <summary>
	''' The column this filter belongs to, set by the normal constructor. The deserializing
	''' constructor leaves it Nothing and records savedColumnID instead.
	''' </summary>
	Private parentColumn As UltraGridColumn = Nothing
	''' <summary>
	''' Created lazily by FilterConditions, so Nothing means the collection was never requested.
	''' HasConditions and HasFilterConditions test it without creating it.
	''' </summary>
	Private conditions As FilterConditionsCollection = Nothing
	Private logicalOperatorValue As FilterLogicalOperator
	''' <summary>
	''' Column identity read during deserialization. MatchesColumn and GetObjectData use it when
	''' the filter has no live column.
	''' </summary>
	Private savedColumnID As SerializedColumnID = Nothing

#End Region ' Data Members

#Region "Constructor"

	''' <summary>
	''' Initializes a new <see cref="ColumnFilter"/> instance.
	''' </summary>
	''' <param name="column">The owning column</param>
	Friend Sub New(ByVal column As UltraGridColumn)
		' A filter always needs an owning column, so a null column fails at once.
		If column Is Nothing Then
			Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_149"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_103"))
		End If

		Me.parentColumn = column

		' And is the default, so a fresh filter is not counted by UsesOrOperator.
		Me.logicalOperatorValue = FilterLogicalOperator.And
	End Sub

#End Region ' Constructor

#Region "ISerializable"

	''' <summary>
	''' Rebuilds a filter from its entries in whatever order they come. Unknown names are
	''' skipped. This constructor doesn't call the other one, so entries that aren't present
	''' leave their fields at the type defaults. The column itself is not restored, only its
	''' saved id, so the filter stays detached until CopyFrom copies it into a live filter.
	''' </summary>
	Friend Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Dim e As System.Runtime.Serialization.SerializationInfoEnumerator = info.GetEnumerator()

		While e.MoveNext()
			Dim entry As System.Runtime.Serialization.SerializationEntry = e.Current

			Select Case entry.Name
				Case "Tag"
					Me.DeserializeTag(entry)

				Case "Key"
					Me.Key = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(System.String), Me.Key), System.String)

				Case "LogicalOperator"
					Me.logicalOperatorValue = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(FilterLogicalOperator), Me.logicalOperatorValue), FilterLogicalOperator)

				Case "Column"
					' Only the serialized id is kept and parentColumn stays Nothing, so Column
					' returns Nothing for a deserialized filter.
					Me.savedColumnID = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(SerializedColumnID), Nothing), SerializedColumnID)

				Case "FilterConditions"
					Me.conditions = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(FilterConditionsCollection), Nothing), FilterConditionsCollection)
			End Select
		End While
	End Sub

#End Region ' ISerializable

#Region "ISerializable.GetObjectData"

	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Sets the assembly name recorded with the data, so the filter is read back against
		' that assembly.
		info.AssemblyName = "Infragistics.Win.UltraWinGrid"

		Me.SerializeTag(info)

		' Key
		'
		Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Key", Me.Key)

		' LogicalOperator
		'
		If Me.UsesOrOperator() Then
			' The operator is written only when it is not And, which matches how
			' UsesOrOperator and IsFilterActive treat the default.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "LogicalOperator", Me.LogicalOperator)
		End If

		' Column
		'
		If Me.Column IsNot Nothing Then
			' A live column is saved through its band's serialized id so it can be matched
			' again after loading. A filter without a column writes back whatever id it was
			' loaded with, so the id survives a load followed by a save.
			Dim columnID As SerializedColumnID = Me.Column.Band.GetSerializedColumnID(Me.Column)
			If columnID IsNot Nothing Then
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Column", columnID)
			End If
		Else
			If Me.savedColumnID IsNot Nothing Then
				Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "Column", Me.savedColumnID)
			End If
		End If

		' FilterConditions
		'
		If Me.HasConditions() Then
			' Conditions are written only when there is at least one, so the lazy collection
			' isn't created just to serialize it.
			Infragistics.Shared.Serialization.Utils.SerializeProperty(info, "FilterConditions", Me.FilterConditions)
		End If
	End Sub

#End Region ' ISerializable.GetObjectData

#Region "Properties"

	''' <summary>
	''' Returns the UltraGridColumn that this object applies to.
	''' </summary>
	Public ReadOnly Property Column As UltraGridColumn
		Get
			Return Me.parentColumn
		End Get
	End Property


	''' <summary>Returns a collection of FilterConditions objects specifying the filter conditions for this column.</summary>
	Public ReadOnly Property FilterConditions As FilterConditionsCollection
		Get
			' The first read creates the collection and hooks its change event, so later
			' condition edits reach OnSubObjectPropChanged and are raised as a ColumnFilter
			' change.
			If Me.conditions Is Nothing Then
				Me.conditions = New FilterConditionsCollection(Me)

				AddHandler Me.conditions.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If

			Return Me.conditions
		End Get
	End Property


	''' <summary>Returns or sets A Value that determines if multiple conditions are Anded or Ored together</summary>
	Public Property LogicalOperator As FilterLogicalOperator
		Get
			Return Me.logicalOperatorValue
		End Get

		Set(ByVal value As FilterLogicalOperator)
			' Assigning the current value again does nothing and sends no notification.
			If value = Me.logicalOperatorValue Then
				Return
			End If

			' Values that are not defined members of the enum are refused with
			' InvalidEnumArgumentException before any state changes.
			If Not [Enum].IsDefined(GetType(FilterLogicalOperator), value) Then
				Throw New System.ComponentModel.InvalidEnumArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_104"), CInt(value), GetType(FilterLogicalOperator))
			End If

			Me.logicalOperatorValue = value
			Me.NotifyPropChange(PropertyIds.LogicalOperator)
		End Set
	End Property

#End Region ' Properties

#Region "Methods"

#Region "Internal Methods"

	''' <summary>
	''' Copies tag, conditions and operator from another filter, but not its column or key, so
	''' this filter stays tied to its own column. The tag is copied only when the source would
	''' serialize it, and the operator is set on the field directly, so no LogicalOperator
	''' change is raised.
	''' </summary>
	Friend Sub CopyFrom(ByVal filter As ColumnFilter)
		If filter.ShouldSerializeTag() Then
			Me.tagValue = filter.tagValue
		End If

		' Going through FilterConditions creates this filter's collection, if needed, before
		' InitFromClone fills it.
		Me.FilterConditions.InitFromClone(filter.FilterConditions)

		Me.logicalOperatorValue = filter.logicalOperatorValue
	End Sub

	''' <summary>
	''' Decides whether another filter belongs to this filter's column. A saved id with a
	''' non-empty key is resolved in this column's band; otherwise the other filter's own column
	''' is compared. For example, a deserialized filter with no column but a saved id matches
	''' the filter whose column the band resolves from that id.
	''' </summary>
	Friend Function MatchesColumn(ByVal filter As ColumnFilter) As Boolean
		Dim thisColumn As UltraGridColumn = filter.parentColumn

		If filter.savedColumnID IsNot Nothing AndAlso filter.savedColumnID.Key.Length > 0 Then
			thisColumn = Me.Column.Band.GetColumnBySerializedColumnID(filter.savedColumnID)
		End If

		Return Me.Column Is thisColumn
	End Function

	''' <summary>
	''' Same test as HasConditions, and neither one creates the collection.
	''' </summary>
	Friend ReadOnly Property HasFilterConditions As Boolean
		Get
			Return Me.conditions IsNot Nothing AndAlso Me.conditions.Count > 0
		End Get
	End Property

	''' <summary>
	'''	Method used internally to execute the filter criterion on a value
	'''	the value and return the appropriate value.
	''' </summary>
	''' <param name="row">Row that needs to be checked.</param>
	''' <returns>Boolean value representing if the filter applies to this row or not.</returns>
	Friend Function IsRowIncluded(ByVal row As UltraGridRow) As Boolean
		' ColumnFilter is only active when it has conditions.
		'
		If Not Me.HasFilterConditions Then
			' A filter with no conditions never hides a row.
			Return True
		End If

		Dim filterColumn As UltraGridColumn = Me.Column

		If filterColumn Is Nothing Then
			' A deserialized filter has no Column, so it can't judge any row and keeps it.
			Return True
		End If

		' The column reference in the filter row must be in the same
		' band (or the root band) of the row being filtered.
		'
		If filterColumn.Band IsNot row.Band Then
			' A row from a band other than the column's band is kept, since this filter judges
			' only rows of its own band.
			Return True
		End If

		' With And every condition must match, and the loop stops at the first miss. Example:
		' if conditions A, B and C give true, false, true, the result is False after
		' evaluating only A and B.
		If Me.LogicalOperator = FilterLogicalOperator.And Then
			Dim matched As Boolean = True

			For i As Integer = 0 To Me.FilterConditions.Count - 1
				Dim condition As FilterCondition = Me.FilterConditions(i)

				Dim toMatch As Boolean = condition.IsRowMatched(row)

				matched = If(matched = False, False, toMatch)

				' If any condition does not match the row value, we can bail now
				'
				If matched = False Then
					Exit For
				End If
			Next

			Return matched
		ElseIf FilterLogicalOperator.Or = Me.LogicalOperator Then
			Dim matched As Boolean = False

			For i As Integer = 0 To Me.FilterConditions.Count - 1
				Dim condition As FilterCondition = Me.FilterConditions(i)

				Dim toMatch As Boolean = condition.IsRowMatched(row)

				' If set to matched, remains matched
				'
				matched = If(matched, True, toMatch)

				' If any condition matches the row value, we can bail now
				'
				If matched = True Then
					Exit For
				End If
			Next

			' The Or branch returns False only when no condition matched.
			Return matched
		End If

		' Any other logical operator keeps the row.
		'
		Return True
	End Function

	''' <summary>
	''' Empties the conditions but keeps the collection and the operator, so HasFilterConditions
	''' becomes False without recreating anything.
	''' </summary>
	Friend Sub DiscardConditions()
		If Me.conditions IsNot Nothing Then
			Me.conditions.Clear()
		End If
	End Sub

	''' <summary>
	''' A filter is active when it has conditions or a non-And operator. So an Or filter with no
	''' conditions counts as active here, yet IsRowIncluded still keeps every row for it.
	''' </summary>
	Friend Function IsFilterActive() As Boolean
		Return Me.UsesOrOperator() OrElse Me.HasConditions()
	End Function

	Friend Sub ResetFilter()
		' Goes through the LogicalOperator setter, so moving away from Or raises a
		' notification, while resetting an And filter raises none.
		Me.ResetLogicalOperator()
		Me.RemoveConditions()
	End Sub

	Friend Function UsesOrOperator() As Boolean
		' Any operator other than And counts here, not only Or.
		Return Not (FilterLogicalOperator.And = Me.LogicalOperator)
	End Function

	Friend Sub ResetLogicalOperator()
		Me.LogicalOperator = FilterLogicalOperator.And
	End Sub

	Friend Function HasConditions() As Boolean
		Return Me.conditions IsNot Nothing AndAlso Me.conditions.Count > 0
	End Function

	''' <summary>
	''' Same effect as DiscardConditions: the collection is cleared, not released.
	''' </summary>
	Friend Sub RemoveConditions()
		If Me.conditions IsNot Nothing Then
			Me.conditions.Clear()
		End If
	End Sub

#End Region ' Internal Methods

#Region "Overrides"

	''' <summary>
	''' Notification that a child object has changed.
	''' </summary>
	''' <param name="propChange">Describes the change that has occurred</param>
	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		Me.NotifyPropChange(PropertyIds.ColumnFilter)
	End Sub

#End Region ' Overrides

#End Region ' Methods
End Class

''' <summary>
''' The collection of ColumnFilter objects of a band, one for each column.
''' </summary>
<Serializable()>
Public Class ColumnFiltersCollection
	Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase
	Implements System.Runtime.Serialization.ISerializable

#Region "Data Members"

	''' <summary>
	''' Display texts read from the resource strings once for the type and shared by every
	''' collection.
	''' </summary>
	Friend Shared CustomItemText As String = Infragistics.Shared.SR.GetString("RowFilterDropDownCustomItem")
	Friend Shared AllItemText As String = Infragistics.Shared.SR.GetString("RowFilterDropDownAllItem")
	Friend Shared BlanksItemText As String = Infragistics.Shared.SR.GetString("RowFilterDropDownBlanksItem")
	Friend Shared NonBlanksItemText As String = Infragistics.Shared.SR.GetString("RowFilterDropDownNonBlanksItem")

	''' <summary>
	''' Columns version recorded at the last sync. Together with the list length, it decides
	''' whether SyncInternalList can skip its work.
	''' </summary>
	Private lastSyncColumnsVersion As Integer = -1

	'Band that this collection is associated with
	'
	Private owningBand As UltraGridBand = Nothing

#End Region ' Data Members

#Region "Constructors"

	''' <summary>
	''' Initializes a new <see cref="ColumnFiltersCollection"/> instance.
	''' </summary>
	''' <param name="band">The owning band for this collection</param>
	Friend Sub New(ByVal band As UltraGridBand)
		' A collection always needs an owning band, so a null band fails at once.
		If band Is Nothing Then
			Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_104"), Infragistics.Shared.SR.GetString("LE_ArgumentNullException_319"))
		End If

		Me.owningBand = band
	End Sub

#End Region ' Constructors

#Region "ISerializable"

	''' <summary>
	''' Each entry whose object type is ColumnFilter is added as it is read, and a Tag entry
	''' restores the tag. The owning band is not set here, so for a deserialized collection Band
	''' is Nothing, and InitialCapacity and IndexOf fall back to their band-free paths.
	''' </summary>
	Friend Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
		Dim e As System.Runtime.Serialization.SerializationInfoEnumerator = info.GetEnumerator()

		While e.MoveNext()
			Dim entry As System.Runtime.Serialization.SerializationEntry = e.Current

			If entry.ObjectType Is GetType(ColumnFilter) Then
				Dim filter As ColumnFilter = DirectCast(Infragistics.Shared.Serialization.Utils.DeserializeProperty(entry, GetType(ColumnFilter), Nothing), ColumnFilter)

				If filter IsNot Nothing Then
					Me.InternalAdd(filter)
				End If
			ElseIf entry.Name = "Tag" Then
				Me.DeserializeTag(entry)
			End If
		End While
	End Sub

#End Region ' ISerializable

#Region "ISerializable.GetObjectData"

	Private Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
		' Sets the assembly name recorded with the data, as ColumnFilter does.
		info.AssemblyName = "Infragistics.Win.UltraWinGrid"

		Me.SerializeTag(info)

		If Me.List.Count > 0 Then
			For i As Integer = 0 To Me.List.Count - 1
				Dim filter As ColumnFilter = TryCast(Me.List(i), ColumnFilter)

				If filter IsNot Nothing Then
					' Each filter is stored under its slot number as the name, such as "0" or
					' "1". Empty slots are skipped, so the numbers can have gaps, and the
					' reader picks filters by type rather than by name.
					Infragistics.Shared.Serialization.Utils.SerializeProperty(info, i.ToString(), filter)
				End If
			Next
		End If
	End Sub

#End Region ' ISerializable.GetObjectData

#Region "Properties"

	''' <summary>
	''' The list holds one slot per column, so its size starts at the band's column count. 10 is
	''' used when there is no band or no columns.
	''' </summary>
	Protected Overrides ReadOnly Property InitialCapacity As Integer
		Get
			If Me.Band IsNot Nothing AndAlso Me.Band.Columns IsNot Nothing Then
				Return Me.Band.Columns.Count
			End If

			Return 10
		End Get
	End Property

	''' <summary>
	''' Retrieves a collection of values for each of the relevant items
	''' for this collection.
	''' </summary>
	Public Overrides Property All As Object()
		Get
			' Syncing first gives one entry per current column. GetItem fills empty slots, so
			' reading All creates a filter for every column.
			Me.SyncInternalList()

			Dim objectList As Object() = New Object(Me.Count - 1) {}

			For i As Integer = 0 To Me.Count - 1
				objectList(i) = Me.GetItem(i)
			Next

			Return objectList
		End Get
		Set(ByVal value As Object())
			' Membership follows the band's columns, so the array can't be replaced.
			Throw New NotSupportedException()
		End Set
	End Property


	''' <summary>
	''' Retrieves whether this particular collection is read-only
	''' </summary>
	Public Overrides ReadOnly Property IsReadOnly As Boolean
		Get
			' The collection reports itself read-only because its slots are created from the
			' band's columns, not through Add or Remove.
			Return True
		End Get
	End Property

	''' <summary>
	''' Retrieves the band that owns this collection.
	''' </summary>
	Private ReadOnly Property Band As UltraGridBand
		Get
			Return Me.owningBand
		End Get
	End Property

#End Region ' Properties

#Region "Methods"

	''' <summary>
	''' Unhooks every filter before clearing, so dropped filters no longer raise ColumnFilters
	''' changes through this collection.
	''' </summary>
	Private Sub ClearInternal()
		For i As Integer = 0 To Me.List.Count - 1
			Dim filter As ColumnFilter = TryCast(Me.List(i), ColumnFilter)

			If filter IsNot Nothing Then
				RemoveHandler filter.SubObjectPropChanged, Me.SubObjectPropChangeHandler
			End If
		Next

		Me.InternalClear()
	End Sub

	''' <summary>
	''' Unhooks the filter in this one slot before removing it, as ClearInternal does for the
	''' whole list.
	''' </summary>
	Private Sub RemoveAtInternal(ByVal i As Integer)
		Dim filter As ColumnFilter = TryCast(Me.List(i), ColumnFilter)

		If filter IsNot Nothing Then
			RemoveHandler filter.SubObjectPropChanged, Me.SubObjectPropChangeHandler
		End If

		Me.InternalRemove(i)
	End Sub

	''' <summary>
	''' Brings the list into step with the band's columns, so that slot i holds either the
	''' filter for column i or Nothing. Filters whose column has left the band are dropped.
	''' </summary>
	Private Sub SyncInternalList()
		Dim columns As ColumnsCollection = Me.Band.Columns
		Dim colCount As Integer = columns.Count

		' We don't need to synchronize if the columns didn't change
		' (our version of the list is good).
		If colCount = Me.List.Count AndAlso Me.lastSyncColumnsVersion = Me.Band.ColumnsVersion Then
			Return
		End If

		' Need to sync..
		'
		If colCount = 0 Then
			' With no columns, every filter is unhooked and dropped.
			Me.ClearInternal()

			Return
		End If

		' Trims the capacity to the current count before the list is reshaped.
		Me.List.Capacity = Me.List.Count

		' First pass - remove elements that
		' have been deleted
		'
		Dim j As Integer
		Dim i As Integer = 0

		' Walks the list once, comparing each filter's column Index j with its slot i. A
		' negative j removes the filter, j greater than i inserts an empty slot before it, and
		' j less than i removes the slot before it. Example: filters for columns 0 and 2
		' sitting in slots 0 and 1 become [f0, Nothing, f2] after one insert.
		While i < Me.List.Count
			If Me.List(i) IsNot Nothing Then
				j = DirectCast(Me.List(i), ColumnFilter).Column.Index

				'Remove the element if it is not at the right spot or if it has been deleted
				'
				If j < 0 Then
					Me.RemoveAtInternal(i)
					' The next entry shifts into slot i, so i is stepped back to examine that
					' entry after the increment below.
					i -= 1
				ElseIf j < i Then
					Me.RemoveAtInternal(i - 1)
					' Removing the earlier slot moves this filter down one place. Stepping
					' back two, then adding one, re-examines it at its new slot.
					i -= 2
				ElseIf j > i Then
					Me.List.Insert(i, Nothing)
				End If
			End If

			i += 1
		End While

		' By now the list is in the right order and all necessary elements
		' have been removed.  Fill in any null elements that may have been
		' inserted above until the list is the right size.
		'
		If colCount >= Me.List.Count Then
			' Pads with empty slots until there is one per column.
			While colCount > Me.List.Count
				Me.List.Add(Nothing)
			End While
		Else
			' Unhook each ColumnFilter at the tail of the list
			' before removing it.
			'
			For h As Integer = Me.List.Count - 1 To colCount Step -1
				Dim filter As ColumnFilter = TryCast(Me.List(h), ColumnFilter)

				If filter IsNot Nothing Then
					RemoveHandler filter.SubObjectPropChanged, Me.SubObjectPropChangeHandler
				End If
			Next

			' The tail beyond the column count, already unhooked above, is removed in one
			' call.
			Me.List.RemoveRange(colCount, Me.List.Count - colCount)
		End If

		' Mark that we synched the list...
		'
		Me.lastSyncColumnsVersion = Me.Band.ColumnsVersion
	End Sub


	''' <summary>
	''' Returns the index of the item in the collection that is associated with the specified key
	''' </summary>
	''' <param name="key">The key for the ColumnFilter object</param>
	''' <returns>
	''' <c>-1</c> if the specified key is not found in the collection.
	''' </returns>
	Public Overloads Overrides Function IndexOf(ByVal key As String) As Integer
		' Keys are column keys, so with a band the lookup goes to the band's columns, whose
		' index equals the filter's slot after a sync.
		If Me.Band IsNot Nothing Then
			Return Me.Band.Columns.IndexOf(key)
		End If

		Return MyBase.IndexOf(key)
	End Function


	''' <summary>
	''' Returns the item in the collection based on the specified key.
	''' </summary>
	''' <param name="key">The property name of the <see cref="UltraGridColumn"/> corresponding to the ColumnFilter object.</param>
	''' <returns>A <see cref="ColumnFilter"/> object for the UltraGridColumn</returns>
	Protected Overloads Overrides Function GetItem(ByVal key As String) As Infragistics.Shared.IKeyedSubObject
		' Sync the internal structures...
		'
		Me.SyncInternalList()

		' An unknown column key is an error here, whereas HasFilterForKey returns False for
		' it.
		Dim index As Integer = Me.IndexOf(key)
		If index < 0 Then
			Throw New ArgumentException(Infragistics.Shared.SR.GetString("LE_ArgumentException_106"), Infragistics.Shared.SR.GetString("LE_ArgumentException_320"))
		End If

		Return DirectCast(Me.GetItem(index), Infragistics.Shared.IKeyedSubObject)
	End Function


	''' <summary>
	''' Returns the item in the collection based on the specified index.
	''' </summary>
	''' <param name="index">The index of the item to be retrieved</param>
	''' <returns>The item at the specified position</returns>
	Public Overloads Overrides Function GetItem(ByVal index As Integer) As Object
		Me.SyncInternalList()

		Dim filter As ColumnFilter = DirectCast(Me.List(index), ColumnFilter)

		If filter Is Nothing Then
			' Slots fill lazily: the first request for a column's filter creates it, hooks its
			' change event and stores it, so later calls return the same instance.
			filter = New ColumnFilter(Me.Band.Columns(index))

			AddHandler filter.SubObjectPropChanged, Me.SubObjectPropChangeHandler

			Me.List(index) = filter
		End If

		Return filter
	End Function


	''' <summary>
	''' Returns the number of items in the list.
	''' </summary>
	Public Overrides ReadOnly Property Count As Integer
		Get
			Me.SyncInternalList()
			' Because of the padding in SyncInternalList, the count after syncing equals the
			' band's column count.
			Return MyBase.Count
		End Get
	End Property


	''' <summary>
	''' Returns the item in the collection based on the specified index.
	''' </summary>
	Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As ColumnFilter
		Get
			Me.SyncInternalList()
			' The index form also creates a missing filter through GetItem.
			Return DirectCast(Me.GetItem(index), ColumnFilter)
		End Get
	End Property


	''' <summary>
	''' Returns the item in the collection based on the specified key.
	''' </summary>
	''' <param name="columnKey">The property name of the <see cref="UltraGridColumn"/> corresponding to the ColumnFilter object.</param>
	''' <returns>A <see cref="ColumnFilter"/> instance in the collection.</returns>
	Default Public Overloads ReadOnly Property Item(ByVal columnKey As String) As ColumnFilter
		Get
			Me.SyncInternalList()
			Return DirectCast(Me.GetItem(columnKey), ColumnFilter)
		End Get
	End Property


	''' <summary>
	''' Returns the item in the collection based on the specified column
	''' </summary>
	Default Public Overloads ReadOnly Property Item(ByVal column As UltraGridColumn) As ColumnFilter
		Get
			Me.SyncInternalList()
			' Resolves by the column's Index, the same numbering that SyncInternalList keeps
			' slots in.
			Return DirectCast(Me.GetItem(column.Index), ColumnFilter)
		End Get
	End Property


	''' <summary>
	''' Returns true if there is a valid instance at the given index
	''' </summary>
	''' <param name="index">The index to test</param>
	''' <returns>True if there is a valid instance at that index</returns>
	Friend Function HasFilterAt(ByVal index As Integer) As Boolean
		' GetItem can't be used here because it creates an empty filter if
		' one isn't present -- and that's not what we want to check
		Me.SyncInternalList()

		' Bail if no object on that index..
		'
		Return Not (Me.List(index) Is Nothing)
	End Function


	''' <summary>
	''' Returns true if there is a valid instance with the specified key
	''' </summary>
	''' <param name="key">The key of the column whose filter we are testing</param>
	''' <returns>True if there is a valid <see cref="ColumnFilter"/> instance with the specified key</returns>
	Friend Function HasFilterForKey(ByVal key As String) As Boolean
		' Syncs before looking up, so the index fits the current list.
		Me.SyncInternalList()

		Dim index As Integer = Me.IndexOf(key)

		If index < 0 Then
			Return False
		End If

		' Bail if no object on that index..
		'
		Return Not (Me.List(index) Is Nothing)
	End Function


	''' <summary>
	''' Returns true if a ColumnFilter exists for the specified column.
	''' </summary>
	''' <param name="column">The UltraGridColumn</param>
	''' <returns>True if there is a ColumnFilter for the specified column in the collection.</returns>
	Friend Function HasFilterForColumn(ByVal column As UltraGridColumn) As Boolean
		Dim index As Integer = Me.Band.Columns.IndexOf(column)

		' A column not in the band gives -1, so the result is False without touching the list.
		Return index >= 0 AndAlso Me.HasFilterAt(index)
	End Function


	''' <summary>
	''' Clears the column filters for all columns.
	''' </summary>
	Public Sub ClearAllFilters()
		' Only filters that already exist are touched. None is created and operators stay as
		' they are, so an Or filter stays active under HasActiveFilters.
		For i As Integer = 0 To Me.List.Count - 1
			Dim filter As ColumnFilter = TryCast(Me.List(i), ColumnFilter)

			If filter IsNot Nothing Then
				filter.DiscardConditions()
			End If
		Next
	End Sub


	Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
		' Any change in a child filter is passed up as a single ColumnFilters change.
		Me.NotifyPropChange(PropertyIds.ColumnFilters)
	End Sub

	Friend Function PassesRowFilters(ByVal row As UltraGridRow) As Boolean
		' Passing no column means no filter is skipped.
		Return Me.PassesRowAndColumnFilters(row, Nothing)
	End Function

	''' <summary>
	''' Checks a row against every existing filter of this band, skipping the filter of
	''' columnBeingProcessed. The first filter that excludes the row ends the check with False,
	''' and rows from other bands always pass.
	''' </summary>
	Friend Function PassesRowAndColumnFilters(ByVal row As UltraGridRow, ByVal columnBeingProcessed As UltraGridColumn) As Boolean
		Dim ownerBand As UltraGridBand = Me.Band

		If ownerBand Is Nothing Then
			Return True
		End If

		' If we are not checking rows from this band, ignore the rest
		'
		If row.Band IsNot ownerBand Then
			Return True
		End If

		' Sync the internal structures...
		'
		Me.SyncInternalList()

		For i As Integer = 0 To Me.Count - 1
			' HasFilterAt avoids creating filters for columns that never had one, so Me(i)
			' only returns an instance that already exists.
			If Me.HasFilterAt(i) Then
				Dim filter As ColumnFilter = Me(i)

				If filter.Column IsNot columnBeingProcessed AndAlso False = filter.IsRowIncluded(row) Then
					Return False
				End If
			End If
		Next

		Return True
	End Function


	Friend ReadOnly Property IsAnyColumnFilterActive As Boolean
		Get
			' Reads the list directly, without syncing or creating filters. Only filters with
			' conditions count, not an Or operator on its own.
			For i As Integer = 0 To Me.List.Count - 1
				Dim filter As ColumnFilter = DirectCast(Me.List(i), ColumnFilter)

				If filter IsNot Nothing AndAlso filter.HasFilterConditions Then
					Return True
				End If
			Next

			Return False
		End Get
	End Property


#Region "Cloning"

	''' <summary>
	''' Copies only when FilterConditionsEx is among the categories. Each of this band's filters
	''' then takes its tag, conditions and operator from the first source filter that
	''' MatchesColumn accepts. Looping with Me(i) creates a filter in every slot.
	''' </summary>
	Friend Sub CopyFrom(ByVal colFilters As ColumnFiltersCollection, ByVal categories As PropertyCategories)
		If (PropertyCategories.FilterConditionsEx And categories) = 0 Then
			Return
		End If

		If colFilters.ShouldSerializeTag() Then
			Me.tagValue = colFilters.tagValue
		End If

		' Conditions are cleared first, so filters with no matching source end up with no
		' conditions but keep their operator.
		Me.ClearAllFilters()

		For i As Integer = 0 To Me.Count - 1
			Dim filter As ColumnFilter = Me(i)

			For j As Integer = 0 To colFilters.List.Count - 1
				Dim srcFilter As ColumnFilter = TryCast(colFilters.List(j), ColumnFilter)

				If srcFilter IsNot Nothing AndAlso filter.MatchesColumn(srcFilter) Then
					filter.CopyFrom(srcFilter)
					Exit For
				End If
			Next
		Next
	End Sub

	Friend Function HasActiveFilters() As Boolean
		' A list with no slots yet returns False without syncing.
		If Me.List.Count <= 0 Then
			Return False
		End If

		For i As Integer = 0 To Me.Count - 1
			' Me(i) creates a filter in any empty slot. A new filter uses And and has no
			' conditions, so it never counts as active.
			If Me(i).IsFilterActive() Then
				Return True
			End If
		Next

		Return False
	End Function

#End Region ' Cloning

#End Region ' Methods
End Class

#End Region ' ColumnFilter, ColumnFilterCollection classes
