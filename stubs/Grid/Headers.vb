' Stands in for the grid's headers (HeaderBase, ColumnHeader, GroupHeader, HeadersCollection) and
' column groups (UltraGridGroup and its collections).
Imports System.ComponentModel
Imports System.Drawing
Imports System.Runtime.Serialization

Public MustInherit Class HeaderBase
    Inherits GridItemBase

    Private Shared s_stamp As Integer
    Protected visiblePos As Integer = -1
    Private _caption As String
    Private _appearanceHolder As AppearanceHolder
    Private _exclusiveColScrollRegion As ColScrollRegion
    Private _enabled As Boolean = True
    Private _firstItem As Boolean
    Private _stamp As Integer = System.Threading.Interlocked.Increment(s_stamp)

#Region "Caption and position"
    Public Property Caption() As String
        Get
            Return If(Me._caption, Me.DefaultHeaderCaption)
        End Get
        Set(ByVal value As String)
            Me._caption = value
            Me.NotifyPropChange(PropertyIds.Caption)
            Me.DirtyLayout()
        End Set
    End Property

    Friend MustOverride ReadOnly Property DefaultHeaderCaption() As String

    Public Overridable Property VisiblePosition() As Integer
        Get
            If Me.visiblePos < 0 AndAlso Me.Band IsNot Nothing Then Me.Band.OrderedHeaders.GetType()
            Return Math.Max(0, Me.visiblePos)
        End Get
        Set(ByVal value As Integer)
            Dim headers As HeadersCollection = Me.Band.OrderedHeaders
            headers.MoveTo(Me, Math.Max(0, Math.Min(value, headers.Count - 1)))
            Me.NotifyPropChange(PropertyIds.VisiblePosition)
            Me.Band.Layout.DirtyMetrics()
        End Set
    End Property

    Protected Overridable Function ShouldSerializeVisiblePosition() As Boolean
        Return Me.visiblePos >= 0
    End Function

    ' The position the header asks for when the band orders its headers.
    Friend ReadOnly Property RequestedPosition() As Integer
        Get
            Return If(Me.visiblePos < 0, Integer.MaxValue, Me.visiblePos)
        End Get
    End Property

    Friend ReadOnly Property Stamp() As Integer
        Get
            Return Me._stamp
        End Get
    End Property

    Friend Sub SetVisiblePosition(ByVal position As Integer)
        Me.visiblePos = position
    End Sub

    Friend Sub DirtyVisiblePosition()
        If Me.Band IsNot Nothing Then Me.Band.DirtyBandHeaders()
    End Sub

    Private Sub DirtyLayout()
        If Me.Band IsNot Nothing AndAlso Me.Band.Layout IsNot Nothing Then Me.Band.Layout.DirtyGridElement(True)
    End Sub

    Friend ReadOnly Property FirstItem() As Boolean
        Get
            If Me.Band IsNot Nothing AndAlso Me.Band.Layout IsNot Nothing Then Me.Band.Layout.VerifyMetrics()
            Return Me._firstItem
        End Get
    End Property

    Friend Sub SetFirstItem(ByVal value As Boolean)
        Me._firstItem = value
    End Sub

    Public Overridable ReadOnly Property Column() As UltraGridColumn
        Get
            Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property Group() As UltraGridGroup
        Get
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property IsGroup() As Boolean
        Get
            Return TypeOf Me Is GroupHeader
        End Get
    End Property

    Friend Overridable ReadOnly Property Hidden() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Property Enabled() As Boolean
        Get
            Return Me._enabled
        End Get
        Set(ByVal value As Boolean)
            Me._enabled = value
        End Set
    End Property

    Public Property ExclusiveColScrollRegion() As ColScrollRegion
        Get
            Return Me._exclusiveColScrollRegion
        End Get
        Set(ByVal value As ColScrollRegion)
            If Me._exclusiveColScrollRegion IsNot Nothing Then Me._exclusiveColScrollRegion.ExclusiveItems.InternalRemove(Me)
            Me._exclusiveColScrollRegion = value
            If value IsNot Nothing Then value.ExclusiveItems.InternalAdd(Me)
            If Me.Band IsNot Nothing AndAlso Me.Band.Layout IsNot Nothing Then Me.Band.Layout.DirtyScrollRegions(True)
        End Set
    End Property
#End Region

#Region "Extent and origin"
    ' The header's width; the first header also covers the row selectors.
    Friend Overridable ReadOnly Property Extent() As Integer
        Get
            Return Me.ContentExtent + Me.RowSelectorExtent
        End Get
    End Property

    Friend Overridable ReadOnly Property ContentExtent() As Integer
        Get
            Return 0
        End Get
    End Property

    Friend ReadOnly Property RowSelectorExtent() As Integer
        Get
            Return If(Me.FirstItem, Me.Band.RowSelectorExtent, 0)
        End Get
    End Property

    Friend Overridable Sub SetExtent(ByVal newExtent As Integer, ByVal userAction As Boolean)
        If Me.FirstItem Then newExtent -= Me.RowSelectorExtent
        If Me.Column IsNot Nothing Then Me.Column.SetWidthHelper(newExtent, userAction, True, True, True, userAction)
    End Sub

    Friend Overridable Function GetBandExtent(ByVal includePreRowArea As Boolean) As Integer
        Return Me.Band.GetHeaderExtent(includePreRowArea)
    End Function

    Public Overridable ReadOnly Property Height() As Integer
        Get
            Return Me.Band.ColHeaderHeight
        End Get
    End Property

    ' The header's left edge in the region (at its row selector when includeRowSelector is set).
    Friend Function GetOrigin(ByVal csr As ColScrollRegion, ByVal includeRowSelector As Boolean) As Integer
        Dim x As Integer = csr.GetHeaderOrigin(Me)
        If Not includeRowSelector Then x += Me.RowSelectorExtent
        Return x
    End Function

    Friend Function GetRectPos(ByVal csr As ColScrollRegion, ByVal includeRowSelector As Boolean) As Integer
        Return Me.GetOrigin(csr, includeRowSelector)
    End Function
#End Region

#Region "Adjacent columns"
    Friend Overridable Function GetAdjacentColumn(ByVal sourceColumn As UltraGridColumn, ByVal searchFlags As ColumnSearchFlags, ByVal okToPivotBands As Boolean) As UltraGridColumn
        Select Case searchFlags
            Case ColumnSearchFlags.Next : Return Me.Band.GetAdjacentVisibleColumn(sourceColumn, 1)
            Case ColumnSearchFlags.Previous : Return Me.Band.GetAdjacentVisibleColumn(sourceColumn, -1)
            Case ColumnSearchFlags.First : Return Me.Band.GetAdjacentVisibleColumn(Nothing, 1)
            Case ColumnSearchFlags.Last : Return Me.Band.GetAdjacentVisibleColumn(Nothing, -1)
        End Select
        Return Nothing
    End Function

    Friend Overridable Function GetFirstColumn(ByVal okToPivotBands As Boolean) As UltraGridColumn
        Return If(Me.Hidden, Nothing, Me.Column)
    End Function

    Friend Overridable Function GetLastColumn(ByVal okToPivotBands As Boolean) As UltraGridColumn
        Return Me.GetFirstColumn(okToPivotBands)
    End Function

    Friend Overridable Function GetNextColumn(ByVal column As UltraGridColumn, ByVal okToPivotBands As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    Friend Overridable Function GetPrevColumn(ByVal column As UltraGridColumn, ByVal okToPivotBands As Boolean) As UltraGridColumn
        Return Nothing
    End Function

    ' The headers from this one to the other in visible order.
    Friend Function GetRangeToHeader(ByVal spanBands As Boolean, ByVal other As HeaderBase) As HeadersCollection
        Dim headers As HeadersCollection = Me.Band.OrderedColumnHeaders
        Dim a As Integer = headers.IndexOf(Me), b As Integer = headers.IndexOf(other)
        Dim result As New HeadersCollection(Math.Abs(a - b) + 1)
        For i As Integer = Math.Min(a, b) To Math.Max(a, b)
            If i >= 0 AndAlso Not headers(i).Hidden Then result.InternalAdd(headers(i))
        Next
        Return result
    End Function
#End Region

#Region "Selection"
    Friend Overrides ReadOnly Property PivotOnRowScrollRegion() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overrides ReadOnly Property PivotOnColScrollRegion() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ActivationResolved() As Activation
        Get
            Return If(Me._enabled, Activation.ActivateOnly, Activation.Disabled)
        End Get
    End Property

    Friend Overrides ReadOnly Property SelectionStrategyDefault() As ISelectionStrategy
        Get
            Return Me.Band.SelectionStrategyColumn
        End Get
    End Property

    Friend Overrides Function GetOwningRow() As UltraGridRow
        Return Nothing
    End Function

    Friend Overrides Sub AddToSelection(ByVal selection As Selected)
        selection.Columns.InternalAdd(Me)
    End Sub

    Friend Overrides Sub RemoveFromSelection(ByVal selection As Selected)
        selection.Columns.InternalRemove(Me)
    End Sub

    Friend Overrides Sub SetSelectedState(ByVal isSelected As Boolean)
        MyBase.SetSelectedState(isSelected)
        Me.DirtyLayout()
    End Sub

    ' Whether a drag of selected headers may drop at the point.
    Friend Overridable Function CanSelectAt(ByVal dropTarget As DropTarget, ByVal point As Point) As Boolean
        Return dropTarget IsNot Nothing AndAlso dropTarget.GridItem IsNot Nothing AndAlso dropTarget.GridItem.Band Is Me.Band
    End Function

    Friend Overridable Sub ApplySelection(ByRef currentSelection As Selected, ByVal ctrlKeyDown As Boolean, ByVal shiftKeyDown As Boolean, ByVal oldSelected As Selected)
        If Not ctrlKeyDown AndAlso Not shiftKeyDown Then currentSelection = New Selected()
        Me.AddToSelection(currentSelection)
    End Sub
#End Region

#Region "Appearance"
    Public Property Appearance() As AppearanceBase
        Get
            Return Me.AppearanceHolder.Appearance
        End Get
        Set(ByVal value As AppearanceBase)
            Me.AppearanceHolder.Appearance = value
        End Set
    End Property

    Private ReadOnly Property AppearanceHolder() As AppearanceHolder
        Get
            If Me._appearanceHolder Is Nothing Then
                Me._appearanceHolder = New AppearanceHolder()
                If Me.Band IsNot Nothing AndAlso Me.Band.Layout IsNot Nothing Then Me._appearanceHolder.Collection = Me.Band.Layout.Appearances
                AddHandler Me._appearanceHolder.SubObjectPropChanged, Me.SubObjectPropChangeHandler
            End If
            Return Me._appearanceHolder
        End Get
    End Property

    Protected Overrides Sub OnSubObjectPropChanged(ByVal propChange As PropChangeInfo)
        Me.NotifyPropChange(PropertyIds.Appearance, propChange)
        Me.DirtyLayout()
    End Sub

    ' The header's own appearance over the overrides' header appearance and the header colours.
    Friend Sub ResolveAppearance(ByRef appData As AppearanceData, ByRef requestedProps As AppearancePropFlags)
        Dim request As New AppearanceRequest(GetType(HeaderBase), requestedProps)
        If Me.Selected Then
            If (request.UnresolvedProps And AppearancePropFlags.BackColor) <> 0 Then appData.BackColor = SystemColors.Highlight
            If (request.UnresolvedProps And AppearancePropFlags.ForeColor) <> 0 Then appData.ForeColor = SystemColors.HighlightText
        End If
        If Me._appearanceHolder IsNot Nothing AndAlso Me._appearanceHolder.HasAppearance Then AppearanceData.MergeAppearance(appData, Me._appearanceHolder.Appearance.Data, request.UnresolvedProps)
        Me.Band.ResolveHeaderAppearance(appData, request)
        Me.Band.Layout.ResolveDefaultAppearance(appData, request, SystemColors.Control, SystemColors.ControlDark, SystemColors.ControlText, True)
        requestedProps = request.UnresolvedProps
    End Sub

    ' Room for the sort indicator on the right of the header's content.
    Friend Sub AdjustContentRect(ByRef rect As Rectangle)
        rect.Inflate(-2, -1)
    End Sub

    Friend Sub AdjustTextRect(ByRef rect As Rectangle)
        rect.Inflate(-1, 0)
    End Sub

    ' Places the appearance's image at the left of the rectangle and takes its room; True when scaled.
    Friend Function PositionImageRect(ByRef remainingRect As Rectangle, ByRef imageRect As Rectangle, ByVal appearance As AppearanceData) As Boolean
        Dim image As Image = appearance.GetImage(Me.Band.Layout.Grid.ImageList)
        If image Is Nothing Then
            imageRect = Rectangle.Empty
            Return False
        End If
        Dim size As Size = image.Size
        Dim scaled As Boolean = size.Height > remainingRect.Height
        If scaled Then size = New Size(Math.Max(1, size.Width * remainingRect.Height \ Math.Max(1, size.Height)), remainingRect.Height)
        imageRect = New Rectangle(remainingRect.X, remainingRect.Y + (remainingRect.Height - size.Height) \ 2, size.Width, size.Height)
        remainingRect.X += size.Width + 2
        remainingRect.Width -= size.Width + 2
        Return scaled
    End Function
#End Region

#Region "Serialization"
    Friend Sub DeserializeHelper(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        For Each entry As SerializationEntry In info
            Select Case entry.Name
                Case "Caption" : Me._caption = CStr(entry.Value)
                Case "VisiblePosition" : Me.visiblePos = CInt(entry.Value)
                Case "Tag" : Me.DeserializeTag(entry)
            End Select
        Next
    End Sub

    Friend Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        If Me._caption IsNot Nothing Then info.AddValue("Caption", Me._caption)
        If Me.ShouldSerializeVisiblePosition() Then info.AddValue("VisiblePosition", Me.visiblePos)
        Me.SerializeTag(info)
    End Sub

    Friend Sub CopyFrom(ByVal source As HeaderBase)
        Me._caption = source._caption
        Me.visiblePos = source.visiblePos
    End Sub
#End Region
End Class

Public Class ColumnHeader
    Inherits HeaderBase

    Private _column As UltraGridColumn

    Friend Sub New(ByVal column As UltraGridColumn)
        Me._column = column
    End Sub

    Public Overrides ReadOnly Property Column() As UltraGridColumn
        Get
            Return Me._column
        End Get
    End Property

    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._column.Band
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultHeaderCaption() As String
        Get
            Return Me._column.Key
        End Get
    End Property

    Friend Overrides ReadOnly Property Hidden() As Boolean
        Get
            Return Me._column.Hidden
        End Get
    End Property

    Friend Overrides ReadOnly Property ContentExtent() As Integer
        Get
            Return Me._column.Extent
        End Get
    End Property

    Friend Overrides ReadOnly Property SelectChangeType() As SelectChangeCategory
        Get
            Return SelectChangeCategory.Column
        End Get
    End Property

    Friend Overrides Function GetAdjacentColumn(ByVal sourceColumn As UltraGridColumn, ByVal searchFlags As ColumnSearchFlags, ByVal okToPivotBands As Boolean) As UltraGridColumn
        If searchFlags = ColumnSearchFlags.Above OrElse searchFlags = ColumnSearchFlags.Below OrElse searchFlags = ColumnSearchFlags.Top OrElse searchFlags = ColumnSearchFlags.Bottom Then Return sourceColumn
        Return MyBase.GetAdjacentColumn(sourceColumn, searchFlags, okToPivotBands)
    End Function
End Class

Public Class GroupHeader
    Inherits HeaderBase

    Private _group As UltraGridGroup

    Friend Sub New(ByVal group As UltraGridGroup)
        Me._group = group
    End Sub

    Public Overrides ReadOnly Property Group() As UltraGridGroup
        Get
            Return Me._group
        End Get
    End Property

    Public Overrides ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._group.Band
        End Get
    End Property

    Friend Overrides ReadOnly Property DefaultHeaderCaption() As String
        Get
            Return Me._group.Key
        End Get
    End Property

    Friend Overrides ReadOnly Property Hidden() As Boolean
        Get
            Return Me._group.Hidden
        End Get
    End Property

    Friend Overrides ReadOnly Property ContentExtent() As Integer
        Get
            Dim width As Integer = 0
            For Each column As UltraGridColumn In Me._group.Columns
                If Not column.Hidden Then width += column.Extent
            Next
            Return width
        End Get
    End Property

    Friend Overrides ReadOnly Property SelectChangeType() As SelectChangeCategory
        Get
            Return SelectChangeCategory.Group
        End Get
    End Property

    Friend Overrides Function GetFirstColumn(ByVal okToPivotBands As Boolean) As UltraGridColumn
        For Each column As UltraGridColumn In Me._group.Columns
            If Not column.Hidden Then Return column
        Next
        Return Nothing
    End Function

    Friend Overrides Function GetLastColumn(ByVal okToPivotBands As Boolean) As UltraGridColumn
        Dim last As UltraGridColumn = Nothing
        For Each column As UltraGridColumn In Me._group.Columns
            If Not column.Hidden Then last = column
        Next
        Return last
    End Function

    Friend Overrides Function GetNextColumn(ByVal column As UltraGridColumn, ByVal okToPivotBands As Boolean) As UltraGridColumn
        Dim cols As GroupColumnsCollection = Me._group.Columns
        For i As Integer = cols.IndexOf(column) + 1 To cols.Count - 1
            If Not cols(i).Hidden Then Return cols(i)
        Next
        Return Nothing
    End Function

    Friend Overrides Function GetPrevColumn(ByVal column As UltraGridColumn, ByVal okToPivotBands As Boolean) As UltraGridColumn
        Dim cols As GroupColumnsCollection = Me._group.Columns
        For i As Integer = cols.IndexOf(column) - 1 To 0 Step -1
            If Not cols(i).Hidden Then Return cols(i)
        Next
        Return Nothing
    End Function
End Class

Public Class HeadersCollection
    Inherits KeyedSubObjectsCollectionBase

    Private _initialCapacity As Integer

    Friend Sub New(ByVal initialCapacity As Integer)
        Me._initialCapacity = initialCapacity
    End Sub

    Protected Overrides ReadOnly Property InitialCapacity() As Integer
        Get
            Return Math.Max(1, Me._initialCapacity)
        End Get
    End Property

    Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
        Get
            Return True
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As HeaderBase
        Get
            Return CType(Me.List(index), HeaderBase)
        End Get
    End Property

    Friend Shadows Function InternalAdd(ByVal header As HeaderBase) As Integer
        If Me.List.Contains(header) Then Return Me.List.IndexOf(header)
        Return Me.List.Add(header)
    End Function

    Friend Shadows Sub InternalRemove(ByVal header As HeaderBase)
        Me.List.Remove(header)
    End Sub

    ' Moves the header to the position and renumbers the visible positions.
    Friend Sub MoveTo(ByVal header As HeaderBase, ByVal position As Integer)
        Me.List.Remove(header)
        Me.List.Insert(Math.Min(position, Me.List.Count), header)
        For i As Integer = 0 To Me.List.Count - 1
            CType(Me.List(i), HeaderBase).SetVisiblePosition(i)
        Next
    End Sub
End Class

' A group of columns shown under one group header.
Public Class UltraGridGroup
    Inherits KeyedSubObjectBase

    Private _band As UltraGridBand
    Private _header As GroupHeader
    Private _columns As GroupColumnsCollection
    Private _hidden As Boolean
    Private _position As GroupPosition

    Friend Sub New(ByVal band As UltraGridBand, ByVal key As String)
        MyBase.New(key)
        Me._band = band
    End Sub

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property

    Public ReadOnly Property Header() As GroupHeader
        Get
            If Me._header Is Nothing Then Me._header = New GroupHeader(Me)
            Return Me._header
        End Get
    End Property

    Public ReadOnly Property Columns() As GroupColumnsCollection
        Get
            If Me._columns Is Nothing Then Me._columns = New GroupColumnsCollection(Me)
            Return Me._columns
        End Get
    End Property

    Public Property Hidden() As Boolean
        Get
            Return Me._hidden
        End Get
        Set(ByVal value As Boolean)
            Me._hidden = value
            Me.NotifyPropChange(PropertyIds.Hidden)
        End Set
    End Property

    Friend ReadOnly Property FirstItem() As Boolean
        Get
            Return Me.Header.FirstItem
        End Get
    End Property

    ' A copy of the group for a move; the copy takes its new position through aya.
    Friend Function axi(ByVal change As PosChanged, ByVal copyColumns As Boolean) As UltraGridGroup
        Dim copy As New UltraGridGroup(Me._band, Me.Key)
        copy._original = Me
        If copyColumns Then
            For Each column As UltraGridColumn In Me.Columns
                copy.Columns.Add(column)
            Next
        End If
        Return copy
    End Function
    Private _original As UltraGridGroup

    Friend Sub aya(ByVal position As GroupPosition)
        Me._position = position
    End Sub

    ' The group the copy stands for, moved to the copy's position.
    Friend Function axj() As UltraGridGroup
        Dim target As UltraGridGroup = If(Me._original, Me)
        If Me._position IsNot Nothing Then target.Header.SetVisiblePosition(Me._position.VisiblePos)
        Return target
    End Function
End Class

Public Class GroupPosition
    Friend VisiblePos As Short
End Class

Public Class GroupsCollection
    Inherits KeyedSubObjectsCollectionBase

    Private _band As UltraGridBand

    Friend Sub New(ByVal band As UltraGridBand)
        Me._band = band
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridGroup
        Get
            Return CType(Me.List(index), UltraGridGroup)
        End Get
    End Property

    Public Function Add(ByVal group As UltraGridGroup) As Integer
        Dim index As Integer = Me.InternalAdd(group)
        Me._band.DirtyBandHeaders()
        Return index
    End Function

    ' Releases the groups this temporary collection holds without touching the band.
    Friend Sub bgb()
        Me.List.Clear()
    End Sub
End Class

Public Class GroupColumnsCollection
    Inherits KeyedSubObjectsCollectionBase

    Private _group As UltraGridGroup

    Friend Sub New(ByVal group As UltraGridGroup)
        Me._group = group
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
        Get
            Return CType(Me.List(index), UltraGridColumn)
        End Get
    End Property

    Public Function Add(ByVal column As UltraGridColumn) As Integer
        column.SetGroup(Me._group)
        Return Me.List.Add(column)
    End Function
End Class
