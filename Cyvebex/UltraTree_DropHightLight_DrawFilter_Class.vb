Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree

''' <summary>
''' Draw filter of the recipe-type tree while a type is dragged: the group node it would be dropped
''' on is drawn highlighted. Invalidate is raised whenever that node changes, so the tree repaints.
''' </summary>
Public Class UltraTree_DropHightLight_DrawFilter_Class
    Implements IUIElementDrawFilter

    Private mDropHightLightNode As UltraTreeNode

    Public Event Invalidate(ByVal sender As Object, ByVal e As System.EventArgs)

    Public ReadOnly Property DropHightLightNode() As UltraTreeNode
        Get
            Return mDropHightLightNode
        End Get
    End Property

    Public Sub SetDropHighlightNode(ByVal node As UltraTreeNode, ByVal pointInTreeCoords As Point)
        If node Is mDropHightLightNode Then Exit Sub
        mDropHightLightNode = node
        RaiseEvent Invalidate(Me, System.EventArgs.Empty)
    End Sub

    Public Sub ClearDropHighlight()
        If mDropHightLightNode Is Nothing Then Exit Sub
        mDropHightLightNode = Nothing
        RaiseEvent Invalidate(Me, System.EventArgs.Empty)
    End Sub

    Public Function GetPhasesToFilter(ByRef drawParams As UIElementDrawParams) As DrawPhase Implements IUIElementDrawFilter.GetPhasesToFilter
        If mDropHightLightNode Is Nothing OrElse drawParams.Element.GetContext(GetType(UltraTreeNode)) IsNot mDropHightLightNode Then
            Return DrawPhase.None
        End If
        Return DrawPhase.AfterDrawElement
    End Function

    Public Function DrawElement(ByVal drawPhase As DrawPhase, ByRef drawParams As UIElementDrawParams) As Boolean Implements IUIElementDrawFilter.DrawElement
        'Shade the node's row and frame it in the highlight colour
        Dim rect As Rectangle = drawParams.Element.Rect
        Using shade As New SolidBrush(Color.FromArgb(96, SystemColors.Highlight)), frame As New Pen(SystemColors.Highlight, 2)
            drawParams.Graphics.FillRectangle(shade, rect)
            rect.Inflate(-1, -1)
            drawParams.Graphics.DrawRectangle(frame, rect)
        End Using
        Return True
    End Function
End Class
