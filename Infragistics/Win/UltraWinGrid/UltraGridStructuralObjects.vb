Imports System.ComponentModel
' ChildBand class
'
''' <summary>
''' Infrastructure for the child band.
''' </summary>
Public Class UltraGridChildBand
    Inherits Infragistics.Shared.KeyedSubObjectBase
    Implements IScrollableChildBand

    ''' <summary>
    ''' _band is fixed at construction. ParentRow and Index are both derived from
    ''' parentCollection rather than stored.
    ''' </summary>
    Private _band As UltraGridBand
    Private parentCollection As ChildBandsCollection

    ' Rows collection of the child band, created on first use.
    ' 
    Private _rows As RowsCollection = Nothing

    ''' <summary>
    ''' Created on first access through IScrollableChildBand and chained to the parent row's
    ''' manager.
    ''' </summary>
    Private _scrollableRowCountManager As ScrollableRowCountManager = Nothing

    Friend Sub New(ByVal parentCollection As ChildBandsCollection, ByVal band As UltraGridBand)
        ' Both arguments are required, and the exception message comes from the shared string
        ' resources.
        If Nothing Is parentCollection Then
            Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_43"))
        End If
        If Nothing Is band Then
            Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_44"))
        End If
        Me.parentCollection = parentCollection
        Me._band = band
    End Sub ' New

    Public ReadOnly Property Band() As UltraGridBand
        Get
            Return Me._band
        End Get
    End Property ' Band


    Public ReadOnly Property ParentRow() As UltraGridRow
        Get
            Return Me.parentCollection.ParentRow
        End Get
    End Property ' ParentRow

    Public ReadOnly Property Index() As Integer
        Get
            ' Found by searching the owning collection each time, so the value follows any
            ' reordering there.
            Return Me.parentCollection.IndexOf(Me)
        End Get
    End Property ' Index

    Friend ReadOnly Property HaveRowsBeenInitialized() As Boolean
        Get
            ' Checking this never creates rows, unlike reading Rows. RefreshChildRows relies
            ' on that to skip bands that were never expanded.
            Return Nothing IsNot Me._rows
        End Get
    End Property

    Friend ReadOnly Property TopLevelRows() As RowsCollection
        Get
            ' For the root band the answer is the layout's own row collection.
            If Me.Band Is Me.Band.Layout.Bands(0) Then
                Return Me._band.Layout.Rows
            End If

            ' When the parent row sits in a child band of the same band, the walk climbs to
            ' that band's top-level rows. For example, nested group-by levels of one band all
            ' share the outermost collection. Otherwise this band's own rows are returned.
            If Me.ParentRow.ParentChildBand IsNot Nothing AndAlso Me.ParentRow.ParentChildBand.Band Is Me.Band Then
                Return Me.ParentRow.ParentChildBand.TopLevelRows
            End If

            Return Me.Rows
        End Get
    End Property
    Friend ReadOnly Property GroupByColumn() As UltraGridColumn
        Get
            ' Uses the same tests as IsGroupByChildBand but returns the column for the next
            ' level. Example: sorted columns A, B, C under a group-by row on A give B. A
            ' group-by row on C gives Nothing.
            If Not Me.IsGroupByChildBand Then
                Return Nothing
            End If

            If Me.Band.HasGroupBySortColumns Then
                If Not Me.ParentRow.Band Is Me.Band Then
                    ' Below a row of another band, the first level groups by the first sorted
                    ' column.
                    Return Me.Band.SortedColumns(0)
                End If

                If TypeOf Me.ParentRow Is UltraGridGroupByRow Then
                    Dim groupByRow As UltraGridGroupByRow = CType(Me.ParentRow, UltraGridGroupByRow)

                    Dim i As Integer = groupByRow.Band.SortedColumns.IndexOf(groupByRow.Column)

                    If i >= 0 Then
                        Dim nextColumn As UltraGridColumn = Nothing
                        If 1 + i < groupByRow.Band.SortedColumns.Count Then
                            nextColumn = groupByRow.Band.SortedColumns(1 + i)
                        End If

                        Return nextColumn
                    End If
                End If
            End If

            Return Nothing
        End Get
    End Property
    Friend ReadOnly Property IsGroupByChildBand() As Boolean
        Get
            ' Below a row of another band, any group-by sort column makes this a group-by
            ' band. Below a group-by row, the next sorted column must itself be a group-by
            ' column. Example: sorted A, B with a group-by row on B gives i = 1, and since 2
            ' is not below the count of 2, the result is False.
            If Me.Band.HasGroupBySortColumns Then
                If Not Me.ParentRow.Band Is Me.Band Then
                    Return Me.Band.HasGroupBySortColumns
                End If

                If TypeOf Me.ParentRow Is UltraGridGroupByRow Then
                    Dim groupByRow As UltraGridGroupByRow = CType(Me.ParentRow, UltraGridGroupByRow)

                    Dim i As Integer = groupByRow.Band.SortedColumns.IndexOf(groupByRow.Column)

                    If i >= 0 Then
                        Dim nextColumn As UltraGridColumn = Nothing
                        If 1 + i < groupByRow.Band.SortedColumns.Count Then
                            nextColumn = groupByRow.Band.SortedColumns(1 + i)
                        End If

                        If Not nextColumn Is Nothing AndAlso nextColumn.IsGroupByColumn Then
                            Return True
                        End If
                    End If
                End If
            End If

            Return False
        End Get

    End Property

    Public ReadOnly Property Rows() As RowsCollection
        Get
            ' Rows are created and initialized on first access, so touching this property
            ' materializes the child rows.
            If Me._rows Is Nothing Then
                Me._rows = New RowsCollection(Me._band, Me.ParentRow)
                Me._rows.InitializeRows()
            End If

            Return Me._rows
        End Get
    End Property

    Private ReadOnly Property IScrollableChildBand_CanScrollChildRows() As Boolean Implements IScrollableChildBand.CanScrollChildRows
        Get
            ' Child rows can only scroll in a multi-band view style and when the band is not
            ' hidden.
            Return (Me.Band.Layout.ViewStyleImpl.IsMultiBandDisplay AndAlso Not Me._band.HiddenResolved)
        End Get
    End Property
    Private ReadOnly Property IScrollableChildBand_Layout() As UltraGridLayout Implements IScrollableChildBand.Layout
        Get
            Return Me._band.Layout
        End Get
    End Property
    Private ReadOnly Property IScrollableChildBand_ScrollableRowCountManager() As ScrollableRowCountManager Implements IScrollableChildBand.ScrollableRowCountManager
        Get
            ' Building the manager reads Rows, so it also creates the child rows.
            If Nothing Is Me._scrollableRowCountManager Then
                Me._scrollableRowCountManager = New ScrollableRowCountManager(CType(Me.ParentRow, IScrollableChildBand).ScrollableRowCountManager, Me, True)
                Me._scrollableRowCountManager.SetDataList(Me.Rows)
            End If

            Return Me._scrollableRowCountManager
        End Get
    End Property
    Private Sub IScrollableChildBand_OnScrollableRowCountChanged() Implements IScrollableChildBand.OnScrollableRowCountChanged
        ' Any count change only bumps the layout-wide version. It does not recompute anything
        ' here.
        Me.Band.Layout.BumpScrollableRowCountVersion()
    End Sub

    ''' <summary>
    ''' The key always mirrors the band's key and is not serialized. Setting it throws
    ''' NotSupportedException.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides Property Key() As String
        Get
            Return Me._band.Key
        End Get
        Set(ByVal value As String)
            Throw New NotSupportedException(Infragistics.Shared.SR.GetString("LER_NotSupportedException_345"))
        End Set
    End Property
End Class ' UltraGridChildBand

''' <summary>
''' Collection of child bands in the row.
''' </summary>
Public Class ChildBandsCollection
Inherits Infragistics.Shared.KeyedSubObjectsCollectionBase

''' <summary>
''' Fixed at construction and never Nothing, because the constructor rejects Nothing.
''' </summary>
Private _parentRow As UltraGridRow

Friend Sub New(ByVal parentRow As UltraGridRow)
If Nothing Is parentRow Then
Throw New ArgumentNullException(Infragistics.Shared.SR.GetString("LE_ArgumentNullException_45"))
End If

Me._parentRow = parentRow
End Sub

''' <summary>
''' Reports read-only to public callers. Bands are only added or cleared through the Friend
''' AddBand and ClearBands.
''' </summary>
Public Overrides ReadOnly Property IsReadOnly() As Boolean
Get
Return True
End Get
End Property


Public ReadOnly Property ParentRow() As UltraGridRow
Get
Return Me._parentRow
End Get
End Property

Public Default ReadOnly Property Item(ByVal index As Integer) As UltraGridChildBand
Get
Return CType(Me.GetItem(index), UltraGridChildBand)
End Get
End Property

Public Default ReadOnly Property Item(ByVal key As String) As UltraGridChildBand
Get
Return CType(Me.GetItem(key), UltraGridChildBand)
End Get
End Property

Public Default ReadOnly Property Item(ByVal band As UltraGridBand) As UltraGridChildBand
Get
' Linear search by band identity. Returns Nothing when no child band wraps that
' band.
For i As Integer = 0 To Me.Count - 1
	If Me(i).Band Is band Then
		Return Me(i)
	End If
Next

Return Nothing
End Get
End Property

''' <summary>
''' Returns a value indicating whether the child band collection contain rows.
''' </summary>
''' 
Public ReadOnly Property HasChildRows() As Boolean
Get
' Reading Rows on each child band creates its rows, so this check materializes
' every child band's rows up to the first non-empty one.
For Each childBand As UltraGridChildBand In Me
	If childBand.Rows.Count > 0 Then
		Return True
	End If
Next

Return False
End Get
End Property


Friend Sub RefreshChildRows(ByVal refreshAction As RefreshRow, ByVal remapUnBindHandler As Boolean)
Dim childBand As UltraGridChildBand

' Only bands whose rows already exist are refreshed, so the refresh never creates
' rows.
For Each childBand In Me
' Only refresh the rows that have already been created.
If (childBand.HaveRowsBeenInitialized) Then
	childBand.Rows.Refresh(refreshAction, remapUnBindHandler)
End If
Next
End Sub ' RefreshChildRows


Public ReadOnly Property FirstRow() As UltraGridRow
Get
Return Me.GetFirstRow(False)
End Get
End Property

Public ReadOnly Property LastRow() As UltraGridRow
Get
Return Me.GetLastRow(False)
End Get
End Property

''' <returns>First row in the entire child bands collection. Goes thru all the child bands in the collection and returns first row in the first child band that has rows.</returns>
Friend Function GetFirstRow(ByVal avoidCardViewBands As Boolean) As UltraGridRow
' When avoidCardViewBands is True, card-view bands are skipped. Empty bands are always
' skipped, and Nothing means no band had rows.
For i As Integer = 0 To Me.Count - 1
If (Not avoidCardViewBands OrElse Not Me(i).Band.CardView) AndAlso Me(i).Rows.Count > 0 Then
	Return Me(i).Rows(0)
End If
Next

Return Nothing
End Function ' GetFirstRow


''' <summary>
''' Given a ChildBand (or null if getting next after a GroupByRow) get the next visible sibling child band or null if there is none.
''' </summary>
''' <param name="thisBand"></param>
''' <param name="avoidCardViewBand"></param>
''' <returns></returns>
Friend Function GetNextBand(ByVal thisBand As UltraGridChildBand, ByVal avoidCardViewBand As Boolean) As UltraGridChildBand
' IndexOf is -1 for a band not in the collection, so the search then starts at index
' 0. Passing Nothing after a group-by row therefore yields the first band allowed by
' avoidCardViewBand.
Dim i As Integer = Me.IndexOf(thisBand)

i += 1
If i >= 0 AndAlso i < Me.Count Then
While i < Me.Count
	If Not avoidCardViewBand OrElse Not Me(i).Band.CardView Then
		Return Me(i)
	End If

	i += 1
End While
End If

Return Nothing
End Function ' GetNextBand


''' <summary>
''' Given a ChildBand get the previous visible sibling child band or null if there is none.
''' </summary>
''' <param name="thisBand"></param>
''' <param name="avoidCardViewBand"></param>
''' <returns></returns>
Friend Function GetPreviousBand(ByVal thisBand As UltraGridChildBand, ByVal avoidCardViewBand As Boolean) As UltraGridChildBand
' Walks backwards from the band before thisBand. For the first band, or one not found,
' the index drops below 0 and Nothing is returned.
Dim i As Integer = Me.IndexOf(thisBand)

i -= 1
If i >= 0 Then
While i >= 0
	If Not avoidCardViewBand OrElse Not Me(i).Band.CardView Then
		Return Me(i)
	End If

	i -= 1
End While
End If

Return Nothing
End Function ' GetPreviousBand


''' <returns>Last row of the last child band that has rows.</returns>
Friend Function GetLastRow(ByVal avoidCardViewBands As Boolean) As UltraGridRow
' Scans from the last band backwards and returns the final row of the first band with
' rows that passes the card-view filter.
For i As Integer = Me.Count - 1 To 0 Step -1
If (Not avoidCardViewBands OrElse Not Me(i).Band.CardView) AndAlso Me(i).Rows.Count > 0 Then
	Return Me(i).Rows(Me(i).Rows.Count - 1)
End If
Next

Return Nothing
End Function

Protected Overrides ReadOnly Property InitialCapacity() As Integer
Get
' Small starting size for the backing storage of each row's child-band list.
Return 3
End Get
End Property

Public Overrides Property All() As Object()
Get
Return MyBase.All
End Get
Set(ByVal Value As Object())
' The contents can be read as an array but never replaced through this property.
Throw New NotSupportedException()
End Set
End Property

Friend Function AddBand(ByVal childBand As UltraGridChildBand) As Integer
Return MyBase.InternalAdd(childBand)
End Function

Friend Sub ClearBands()
MyBase.InternalClear()
End Sub

Public ReadOnly Property Enumerator() As ChildBandEnumerator
Get
Return New ChildBandEnumerator(Me)
End Get
End Property

''' <summary>
''' Child bands take their keys from their bands, and the collection accepts repeated keys.
''' </summary>
Public Overrides ReadOnly Property AllowDuplicateKeys() As Boolean
Get
Return True
End Get
End Property


End Class

' ChildbandEnumerator class
' 
''' <summary>
''' Enumerator for the child band collection.
''' </summary>
Public Class ChildBandEnumerator
    Inherits Infragistics.Shared.DisposableObjectEnumeratorBase

    Public Sub New(ByVal ChildBands As ChildBandsCollection)
        MyBase.New(ChildBands)
    End Sub ' New


    Public Shadows ReadOnly Property Current() As UltraGridChildBand
        Get
            ' Typed wrapper over the base enumerator's Current. It throws if an element is not
            ' an UltraGridChildBand.
            Return DirectCast(DirectCast(Me, IEnumerator).Current, UltraGridChildBand)
        End Get
    End Property ' Current


End Class ' ChildBandEnumerator

''' <summary>
''' UI element for ColScrollbar.
''' </summary>
Public Class ColScrollbarUIElement
Inherits Win.UltraWinScrollBar.ScrollBarUIElement

''' <summary>
''' Nothing until SetScrollRegion runs, because the constructor does not set it.
''' </summary>
Private _colScrollRegion As ColScrollRegion

Friend Sub New(ByVal parent As UIElement, ByVal scrollInfo As Win.UltraWinScrollBar.ScrollBarInfo)
MyBase.New(parent, scrollInfo)
End Sub

Friend Sub SetScrollRegion(ByVal region As ColScrollRegion, ByVal info As Win.UltraWinScrollBar.ScrollBarInfo)
' Stores the region, makes it the element's primary context, and resets the base
' scroll bar with the new info, in one step.
Me._colScrollRegion = region
Me.PrimaryContext = region
MyBase.Reset(info)
End Sub ' SetScrollRegion

''' <summary>
''' The ColScrollRegion the scrollbar element belongs to.
''' </summary>
Public ReadOnly Property ColScrollRegion() As ColScrollRegion
Get
Return Me._colScrollRegion
End Get
End Property ' ColScrollRegion

End Class ' ColScrollbarUIElement 
