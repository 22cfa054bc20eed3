Partial Class FormUnit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lvwUnit As System.Windows.Forms.ListView
    Friend WithEvents colNBUnit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMMUnit As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMMDescr As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnOK As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lvwUnit = New System.Windows.Forms.ListView
        Me.colNBUnit = New System.Windows.Forms.ColumnHeader
        Me.colMMUnit = New System.Windows.Forms.ColumnHeader
        Me.colMMDescr = New System.Windows.Forms.ColumnHeader
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(360, 16)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Units of measure and their Meal-Master codes:"
        '
        'lvwUnit
        '
        Me.lvwUnit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwUnit.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colNBUnit, Me.colMMUnit, Me.colMMDescr})
        Me.lvwUnit.FullRowSelect = True
        Me.lvwUnit.GridLines = True
        Me.lvwUnit.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwUnit.Location = New System.Drawing.Point(8, 28)
        Me.lvwUnit.MultiSelect = False
        Me.lvwUnit.Name = "lvwUnit"
        Me.lvwUnit.Size = New System.Drawing.Size(360, 244)
        Me.lvwUnit.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwUnit.TabIndex = 1
        Me.lvwUnit.View = System.Windows.Forms.View.Details
        '
        'colNBUnit
        '
        Me.colNBUnit.Text = "Unit"
        Me.colNBUnit.Width = 110
        '
        'colMMUnit
        '
        Me.colMMUnit.Text = "Meal-Master"
        Me.colMMUnit.Width = 100
        '
        'colMMDescr
        '
        Me.colMMDescr.Text = "Description"
        Me.colMMDescr.Width = 130
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.BackColor = System.Drawing.SystemColors.Control
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(150, 282)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        '
        'FormUnit
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(376, 313)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOK, Me.lvwUnit, Me.lblTitle})
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormUnit"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Units"
        Me.ResumeLayout(False)

    End Sub

End Class
