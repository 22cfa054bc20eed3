Imports Infragistics.Win.UltraWinMaskedEdit

''' <summary>
''' Answers an embeddable editor's queries for one grid column. Most answers come straight from
''' the column's settings. Where the column has no setting, the base owner answers instead. Each
''' query receives an owner context, and the helpers below resolve that context to a row, a cell
''' element or a scroll region.
''' </summary>
Friend Class ColumnEditorOwner
    Inherits EmbeddableEditorOwnerBase

    ''' <summary>
    ''' The column that every query reads from. It is assigned once in the constructor and never
    ''' changed afterwards. Members that use Column without a check rely on the constructor
    ''' having rejected Nothing.
    ''' </summary>
    Private m_column As UltraGridColumn = Nothing

    ''' <summary>
    ''' Throws before storing anything when column is Nothing, so an instance always has a
    ''' column to answer from.
    ''' </summary>
    Friend Sub New(ByVal column As UltraGridColumn)
        If column Is Nothing Then
            Throw New System.NullReferenceException(Infragistics.Shared.E.cek("LE_V2_Exception_327"))
        End If
        m_column = column
    End Sub

    Friend ReadOnly Property Column() As UltraGridColumn
        Get
            Return m_column
        End Get
    End Property

    ''' <summary>
    ''' Produces the owner context for a cell: the element itself is the context. That is why
    ''' GetRowFromContext and the scroll-region helpers test for CellUIElement.
    ''' </summary>
    Friend Shared Function CellAsContext(ByVal element As CellUIElement) As Object
        Return element
    End Function

    ''' <summary>
    ''' Accepts two context shapes. A row is returned as is, and a cell element yields its Row.
    ''' Anything else, including Nothing, yields Nothing, which callers such as IsReadOnly and
    ''' DrawAsActive must handle.
    ''' </summary>
    Friend Shared Function GetRowFromContext(ByVal context As Object) As UltraGridRow
        Dim row As UltraGridRow = TryCast(context, UltraGridRow)
        If row IsNot Nothing Then
            Return row
        End If
        Dim cellElement As CellUIElement = TryCast(context, CellUIElement)
        If cellElement Is Nothing Then
            Return Nothing
        End If
        Return cellElement.Row
    End Function

    ''' <summary>
    ''' Finds the row scroll region a cell is drawn in by walking up from the cell element to
    ''' the nearest RowColRegionIntersectionUIElement. A row context has no element tree to
    ''' walk, so it gives Nothing, as does a cell without such an ancestor.
    ''' </summary>
    Friend Shared Function GetRowScrollRegion(ByVal context As Object) As RowScrollRegion
        Dim cellElement As CellUIElement = TryCast(context, CellUIElement)
        If cellElement Is Nothing Then
            Return Nothing
        End If
        Dim intersection As RowColRegionIntersectionUIElement = CType(cellElement.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
        If intersection IsNot Nothing Then
            Return intersection.RowScrollRegion
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same walk as GetRowScrollRegion, but returns the intersection's column scroll region.
    ''' DrawAsActive compares both results with the layout's active regions.
    ''' </summary>
    Friend Shared Function GetColScrollRegion(ByVal context As Object) As ColScrollRegion
        Dim cellElement As CellUIElement = TryCast(context, CellUIElement)
        If cellElement Is Nothing Then
            Return Nothing
        End If
        Dim intersection As RowColRegionIntersectionUIElement = CType(cellElement.GetAncestor(GetType(RowColRegionIntersectionUIElement)), RowColRegionIntersectionUIElement)
        If intersection IsNot Nothing Then
            Return intersection.ColScrollRegion
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reports False, instead of failing, while the column is not yet in a layout or the layout
    ''' has no grid.
    ''' </summary>
    Public Overrides ReadOnly Property DesignMode() As Boolean
        Get
            Return Column.Layout IsNot Nothing AndAlso Column.Layout.Grid IsNot Nothing AndAlso Column.Layout.Grid.DesignMode
        End Get
    End Property

    ''' <summary>
    ''' The context is ignored: every cell of the column is edited with the column's single
    ''' editor.
    ''' </summary>
    Public Overrides Function GetEditor(ByVal ownerContext As Object) As EmbeddableEditorBase
        Return Column.Editor
    End Function

    ''' <summary>
    ''' Assumes the column's layout is already attached to a grid; unlike DesignMode, nothing
    ''' here checks for a missing layout.
    ''' </summary>
    Public Overrides Function GetControl(ByVal ownerContext As Object) As System.Windows.Forms.Control
        Return Column.Layout.Grid
    End Function

    Public Overrides Function GetDataType(ByVal ownerContext As Object) As System.Type
        Return Column.DataType
    End Function

    ''' <summary>
    ''' Column settings win over base values one at a time. With both Format and FormatInfo set,
    ''' the base is never asked. With Format "N2" and no FormatInfo, the result is "N2" with the
    ''' base provider; with neither set, both come from the base.
    ''' </summary>
    Public Overrides Sub GetFormatInfo(ByVal ownerContext As Object, ByRef format As String, ByRef provider As System.IFormatProvider)
        If Column.Format IsNot Nothing AndAlso Column.FormatInfo IsNot Nothing Then
            format = Column.Format
            provider = Column.FormatInfo
            Return
        End If
        Dim baseFormat As String = Nothing
        Dim baseProvider As System.IFormatProvider = Nothing
        ' The base fills both locals whenever either column setting is missing, but only the
        ' missing half is copied out below.
        MyBase.GetFormatInfo(ownerContext, baseFormat, baseProvider)
        If Column.Format IsNot Nothing Then
            format = Column.Format
        Else
            format = baseFormat
        End If
        If Column.FormatInfo IsNot Nothing Then
            provider = Column.FormatInfo
            Return
        End If
        provider = baseProvider
    End Sub

    ''' <summary>
    ''' Reads the value through the row rather than a cell object. The context must resolve to a
    ''' row, because the result of GetRowFromContext is used without a Nothing check.
    ''' </summary>
    Public Overrides Function GetValue(ByVal ownerContext As Object) As Object
        Dim row As UltraGridRow = GetRowFromContext(ownerContext)
        Dim value As Object = row.GetCellValue(Column)
        Return value
    End Function

    ''' <summary>
    ''' Only a cell-element context can be enabled; a row context or Nothing reports False.
    ''' </summary>
    Public Overrides Function IsEnabled(ByVal ownerContext As Object) As Boolean
        Dim cellElement As CellUIElement = TryCast(ownerContext, CellUIElement)
        Return cellElement IsNot Nothing AndAlso cellElement.Enabled
    End Function

    Public Overrides Function IsNullable(ByVal ownerContext As Object) As Boolean
        Return Column.IsNullable
    End Function

    ''' <summary>
    ''' Picks a resolver by area. Default and Text go to the row's bcj with this column,
    ''' DropDownListItem to the column's acg, and DropDownList to the column's ace. Any other
    ''' area goes to the base owner, and every handled area returns True.
    ''' </summary>
    Public Overrides Function ResolveAppearance(ByVal ownerContext As Object, ByRef appearance As AppearanceData, ByRef requestedProps As AppearancePropFlags, ByVal area As EmbeddableEditorArea, ByVal hotTracking As Boolean, ByVal customArea As String) As Boolean
        Dim row As UltraGridRow = GetRowFromContext(ownerContext)
        If area = EmbeddableEditorArea.Default OrElse EmbeddableEditorArea.Text = area Then
            ' Captured before bcj runs, because requestedProps is passed by reference and that
            ' call may clear its Cursor flag. Testing the flag again afterwards shows whether
            ' the cursor is still unresolved.
            Dim cursorRequested As Boolean = (requestedProps And AppearancePropFlags.Cursor) <> 0
            row.bcj(Column, appearance, requestedProps, False, False)
            ' When the host is not an UltraGrid, an unresolved cursor is set to the default
            ' cursor. Xor clears the flag here only because the test just above proved it set;
            ' on a clear bit it would set it instead.
            If Column.Layout Is Nothing OrElse Not TypeOf Column.Layout.Grid Is UltraGrid Then
                If cursorRequested AndAlso (requestedProps And AppearancePropFlags.Cursor) <> 0 Then
                    appearance.Cursor = System.Windows.Forms.Cursors.Default
                    requestedProps = requestedProps Xor AppearancePropFlags.Cursor
                End If
            End If
            Return True
        End If
        If EmbeddableEditorArea.DropDownListItem = area Then
            Column.acg(appearance, requestedProps)
            Return True
        End If
        If EmbeddableEditorArea.DropDownList = area Then
            Column.ace(appearance, requestedProps)
            Return True
        End If
        Return MyBase.ResolveAppearance(ownerContext, appearance, requestedProps, area, hotTracking, customArea)
    End Function

    ''' <summary>
    ''' The editor never draws a focus indicator in this column's cells.
    ''' </summary>
    Public Overrides Function ShouldDrawFocus(ByVal ownerContext As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Any key with the Alt modifier is reported unmapped, so Alt+Down returns False even if
    ''' the grid maps it. Other keys are looked up in the grid's key mappings for its current
    ''' state, so a key can be mapped in one state and not in another.
    ''' </summary>
    Public Overrides Function IsKeyMapped(ByVal keyDataArg As System.Windows.Forms.Keys, ByVal element As EmbeddableUIElementBase) As Boolean
        If Column Is Nothing Then
            Return False
        End If
        ' A host that is not an UltraGrid has no key mappings to consult.
        Dim grid As UltraGrid = TryCast(Column.Layout.Grid, UltraGrid)
        If grid Is Nothing Then
            Return False
        End If
        If System.Windows.Forms.Keys.Alt = (System.Windows.Forms.Keys.Alt And keyDataArg) Then
            Return False
        End If
        Return grid.KeyActionMappings.IsKeyMapped(keyDataArg, grid.GetCurrentState())
    End Function

    Public Overrides Sub OnEnterEditor(ByVal editor As EmbeddableEditorBase)
    End Sub

    Public Overrides Sub OnLeaveEditor(ByVal editor As EmbeddableEditorBase)
    End Sub

    ''' <summary>
    ''' Uses the grid's image list whenever the column is attached to a grid, even if that list
    ''' is Nothing. The base is asked only when there is no layout or no grid.
    ''' </summary>
    Public Overrides Function GetImageList(ByVal ownerContext As Object) As System.Windows.Forms.ImageList
        If Column.Layout IsNot Nothing AndAlso Column.Layout.Grid IsNot Nothing Then
            Return Column.Layout.Grid.ImageList
        End If
        Return MyBase.GetImageList(ownerContext)
    End Function

    ''' <summary>
    ''' Only the mask text falls back to the base; the base may also write the three modes, but
    ''' the column's values overwrite them at once. With data mode Raw on a DateTime column, the
    ''' display mode becomes IncludeLiterals whatever MaskDisplayMode says. Always returns True.
    ''' </summary>
    Public Overrides Function GetMaskInfo(ByVal ownerContext As Object, ByRef mask As String, ByRef dataMode As MaskMode, ByRef displayMode As MaskMode, ByRef clipMode As MaskMode) As Boolean
        mask = Column.MaskInput
        If mask Is Nothing Then
            MyBase.GetMaskInfo(ownerContext, mask, dataMode, displayMode, clipMode)
        End If
        dataMode = Column.MaskDataMode
        displayMode = Column.MaskDisplayMode
        clipMode = Column.MaskClipMode
        If dataMode = MaskMode.Raw AndAlso GetType(System.DateTime) Is Column.DataType Then
            displayMode = MaskMode.IncludeLiterals
        End If
        Return True
    End Function

    Public Overrides Function GetNullText(ByVal ownerContext As Object, ByRef nullText As String) As Boolean
        nullText = Column.NullTextResolved
        Return True
    End Function

    Public Overrides Function GetPadChar(ByVal ownerContext As Object, ByRef padChar As Char) As Boolean
        padChar = Column.PadChar
        Return True
    End Function

    Public Overrides Function GetPromptChar(ByVal ownerContext As Object, ByRef promptChar As Char) As Boolean
        promptChar = Column.PromptChar
        Return True
    End Function

    ''' <summary>
    ''' With no resolvable row the cell is read-only. Otherwise the row is editable only when
    ''' the column's aer returns True for it.
    ''' </summary>
    Public Overrides Function IsReadOnly(ByVal ownerContext As Object) As Boolean
        Dim row As UltraGridRow = GetRowFromContext(ownerContext)
        Return row Is Nothing OrElse Not Column.aer(row)
    End Function

    ''' <summary>
    ''' Unchanged and any unlisted value both map to Normal, so only Lower and Upper alter typed
    ''' text.
    ''' </summary>
    Public Overrides Function GetCharacterCasing(ByVal ownerContext As Object) As System.Windows.Forms.CharacterCasing
        Dim casing As System.Windows.Forms.CharacterCasing
        Select Case Column.[Case]
            Case [Case].Lower
                casing = System.Windows.Forms.CharacterCasing.Lower
            Case [Case].Upper
                casing = System.Windows.Forms.CharacterCasing.Upper
            Case [Case].Unchanged
                casing = System.Windows.Forms.CharacterCasing.Normal
            Case Else
                casing = System.Windows.Forms.CharacterCasing.Normal
        End Select
        Return casing
    End Function

    ''' <summary>
    ''' FieldLen is used only when the column's ShouldSerialize check for it is true; otherwise
    ''' the base decides. GetMaxValue and GetMinValue apply the same rule to their limits.
    ''' </summary>
    Public Overrides Function GetMaxLength(ByVal ownerContext As Object, ByRef maxLength As Integer) As Boolean
        If Column.ShouldSerializeFieldLen() Then
            maxLength = Column.FieldLen
            Return True
        End If
        Return MyBase.GetMaxLength(ownerContext, maxLength)
    End Function

    Public Overrides Function GetMaxValue(ByVal ownerContext As Object) As Object
        If Column.ShouldSerializeMaxValue() Then
            Return Column.MaxValue
        End If
        Return MyBase.GetMaxValue(ownerContext)
    End Function

    Public Overrides Function GetMinValue(ByVal ownerContext As Object) As Object
        If Column.ShouldSerializeMinValue() Then
            Return Column.MinValue
        End If
        Return MyBase.GetMinValue(ownerContext)
    End Function

    Public Overrides Function GetPasswordChar(ByVal ownerContext As Object, ByRef passwordChar As Char) As Boolean
        Return MyBase.GetPasswordChar(ownerContext, passwordChar)
    End Function

    ''' <summary>
    ''' A column value list takes precedence; the base is asked only when the column has none.
    ''' </summary>
    Public Overrides Function GetValueList(ByVal ownerContext As Object) As IValueList
        If Column.ValueList IsNot Nothing Then
            Return Column.ValueList
        End If
        Return MyBase.GetValueList(ownerContext)
    End Function

    ''' <summary>
    ''' When the grid has a context menu, the editor offers it, reached through the Control
    ''' cast; otherwise the base supplies one.
    ''' </summary>
    Public Overrides Function GetContextMenu(ByVal ownerContext As Object) As System.Windows.Forms.ContextMenu
        If Column IsNot Nothing AndAlso Column.Layout IsNot Nothing AndAlso Column.Layout.Grid IsNot Nothing AndAlso CType(Column.Layout.Grid, System.Windows.Forms.Control).ContextMenu IsNot Nothing Then
            Return CType(Column.Layout.Grid, System.Windows.Forms.Control).ContextMenu
        End If
        Return MyBase.GetContextMenu(ownerContext)
    End Function

    Public Overrides Function IsMultiLine(ByVal ownerContext As Object) As Boolean
        Return Column.IsCellMultiLine
    End Function

    Public Overrides Function IsVertical(ByVal ownerContext As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Only the DropDownList style restricts input to list items. DropDownValidate instead
    ''' forces EnsureValueIsInList below, and every other style leaves that choice to the base.
    ''' </summary>
    Public Overrides Function MustSelectFromList(ByVal ownerContext As Object) As Boolean
        Return ColumnStyle.DropDownList = Column.Style
    End Function

    Public Overrides Function MustDisplayFromList(ByVal ownerContext As Object) As Boolean
        Return False
    End Function

    Public Overrides Function EnsureValueIsInList(ByVal ownerContext As Object) As Boolean
        If ColumnStyle.DropDownValidate = Column.Style Then
            Return True
        End If
        Return MyBase.EnsureValueIsInList(ownerContext)
    End Function

    ''' <summary>
    ''' Wrapping follows IsMultiLine, so a multi-line cell always wraps and a single-line cell
    ''' never does.
    ''' </summary>
    Public Overrides Function WrapText(ByVal ownerContext As Object) As Boolean
        Return IsMultiLine(ownerContext)
    End Function

    Public Overrides Function GetDropDownListOffset(ByVal ownerContext As Object) As System.Drawing.Size
        Return MyBase.GetDropDownListOffset(ownerContext)
    End Function

    Public Overrides Function EnterEditModeOnClick(ByVal ownerContext As Object) As Boolean
        Return False
    End Function

    Public Overrides Function GetAutoEdit(ByVal ownerCotext As Object) As Boolean
        Return Column.AutoEdit
    End Function

    ''' <summary>
    ''' Always reports no border and returns True, so the editor draws no border of its own in
    ''' these cells.
    ''' </summary>
    Public Overrides Function GetBorderStyle(ByVal ownerContext As Object, ByRef borderStyle As UIElementBorderStyle) As Boolean
        borderStyle = UIElementBorderStyle.None
        Return True
    End Function

    ''' <summary>
    ''' Returns True when this column's cell in the row is editing and the context's column and
    ''' row regions are the layout's active ones; with split regions, only the copy in the
    ''' active pair draws active. Returns Default when no row resolves or no active cell is
    ''' editing. Returns False otherwise, e.g. the same cell editing in an inactive region.
    ''' </summary>
    Public Overrides Function DrawAsActive(ByVal ownerContext As Object) As DefaultableBoolean
        Dim row As UltraGridRow = GetRowFromContext(ownerContext)
        If row Is Nothing Then
            Return DefaultableBoolean.Default
        End If
        ' HasCell is checked first so the Cells indexer runs only when the row already holds a
        ' cell for this column. Otherwise cell stays Nothing and the edit-mode test fails.
        Dim cell As UltraGridCell = If(row.Cells.HasCell(Column), row.Cells(Column), Nothing)
        If cell IsNot Nothing AndAlso cell.IsInEditMode AndAlso Column.Layout.ActiveColScrollRegion Is GetColScrollRegion(ownerContext) AndAlso Column.Layout.ActiveRowScrollRegion Is GetRowScrollRegion(ownerContext) Then
            Return DefaultableBoolean.True
        End If
        If Column.Layout.ActiveCell Is Nothing OrElse Not Column.Layout.ActiveCell.IsInEditMode Then
            Return DefaultableBoolean.Default
        End If
        Return DefaultableBoolean.False
    End Function

    Public Overrides Function UseDefaultEditorCursor(ByVal ownerContext As Object) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Forces a vertical scroll bar when the column asks for one; otherwise the base decides.
    ''' </summary>
    Public Overrides Function GetTextBoxScrollBars(ByVal ownerContext As Object) As System.Windows.Forms.ScrollBars
        If Column IsNot Nothing AndAlso Column.VertScrollBar Then
            Return System.Windows.Forms.ScrollBars.Vertical
        End If
        Return MyBase.GetTextBoxScrollBars(ownerContext)
    End Function

End Class
