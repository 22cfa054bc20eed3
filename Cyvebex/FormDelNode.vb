Public Class FormDelNode
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Takes the category from the main form's active tree node, so the main form must have
    ''' TreeRecipeType with a selected node before this dialog opens. A level of 1 is worded as a
    ''' Recipe Group and any other level as a Recipe Type.
    ''' </summary>
    Private Sub FormDelNode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resize Form
        FormSize()
        With MainForms.FormMain
            If .TreeRecipeType.ActiveNode.Level = 1 Then
                Me.Text = "Delete Recipe Group"
                chkDelNode.Text = "Permanently delete the '" & _
                                    .TreeRecipeType.ActiveNode.Text & _
                                    "' Recipe Group."
                ' The count in the warning is the grid's visible rows at load time, which is what
                ' the caller is expected to delete.
                chkDelRecipes.Text = _
                    "Permanently delete all the Recipes contained in the '" & _
                    .TreeRecipeType.ActiveNode.Text & "' Recipe Group." & _
                    ControlChars.CrLf & _
                    "CAUTION: All " & _
                    CStr(.gridRecipe.Rows.VisibleRowCount) & _
                    " recipes now diplayed in the grid will " & _
                    "be permanently deleted."
            Else
                Me.Text = "Delete Recipe Type"

                chkDelNode.Text = "Permanently delete the '" & _
                                    .TreeRecipeType.ActiveNode.Text & _
                                    "' Recipe Type."

                chkDelRecipes.Text = _
                    "Permanently delete all the Recipes contained in the '" & _
                    .TreeRecipeType.ActiveNode.Text & "' Recipe Type." & _
                    ControlChars.CrLf & _
                    "CAUTION: All " & _
                    CStr(.gridRecipe.Rows.VisibleRowCount) & _
                    " recipes now diplayed in the grid will " & _
                    "be permanently deleted."
            End If
            ' With no recipes shown, the recipes option is hidden and stays unchecked, so Delete
            ' can only return Cancel or OK.
            If .gridRecipe.Rows.VisibleRowCount = 0 Then chkDelRecipes.Hide()
        End With

        ' Deleting the category alone is the default choice.
        chkDelNode.Checked = True
        chkDelRecipes.Checked = False
    End Sub

    Private Sub FormSize()
        ' Scales by the main form's factors. For example, a width of 440 with FormScaleWidth 1.25
        ' becomes 550. CInt rounds halves to the nearest even number.
        Me.Width = CInt(Me.Width * MainForms.FormMain.FormScaleWidth)
        Me.Height = CInt(Me.Height * MainForms.FormMain.FormScaleHeight)
        ' Recentres the form, because the start-up centring used the size from before scaling.
        Me.CenterToScreen()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Maps the two boxes to a result code: neither gives Cancel, category only gives OK,
        ' recipes only gives Yes, and both give Retry.
        If chkDelNode.Checked = False And _
            chkDelRecipes.Checked = False Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        ElseIf chkDelNode.Checked = True And _
            chkDelRecipes.Checked = False Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        ElseIf chkDelNode.Checked = False And _
            chkDelRecipes.Checked = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        ElseIf chkDelNode.Checked = True And _
            chkDelRecipes.Checked = True Then
            Me.DialogResult = Windows.Forms.DialogResult.Retry
        End If

        Me.Close()
    End Sub


    ''' <summary>
    ''' Cancel returns Cancel whatever the boxes show.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
