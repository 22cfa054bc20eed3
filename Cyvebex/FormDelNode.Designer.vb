<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FormDelNode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormDelNode))
        Me.ReSize1 = New SelreLio.Windows.Forms.ReSize(Me.components)
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.PanelDelNode = New System.Windows.Forms.Panel
        Me.chkDelRecipes = New System.Windows.Forms.CheckBox
        Me.chkDelNode = New System.Windows.Forms.CheckBox
        Me.PanelDelNode.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReSize1
        '
        Me.ReSize1.About = Nothing
        Me.ReSize1.AutoCenterFormOnLoad = False
        Me.ReSize1.Enabled = True
        Me.ReSize1.HostContainer = Me
        Me.ReSize1.InitialHostContainerHeight = 129.0!
        Me.ReSize1.InitialHostContainerWidth = 440.0!
        Me.ReSize1.Tag = Nothing
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(263, 100)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnDelete.Location = New System.Drawing.Point(107, 100)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Delete"
        '
        'PanelDelNode
        '
        Me.PanelDelNode.BackColor = System.Drawing.Color.Moccasin
        Me.PanelDelNode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelDelNode.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkDelRecipes, Me.chkDelNode})
        Me.PanelDelNode.Location = New System.Drawing.Point(8, 4)
        Me.PanelDelNode.Name = "PanelDelNode"
        Me.PanelDelNode.Size = New System.Drawing.Size(424, 88)
        Me.PanelDelNode.TabIndex = 5
        '
        'chkDelRecipes
        '
        Me.chkDelRecipes.Location = New System.Drawing.Point(8, 40)
        Me.chkDelRecipes.Name = "chkDelRecipes"
        Me.chkDelRecipes.Size = New System.Drawing.Size(412, 36)
        Me.chkDelRecipes.TabIndex = 2
        Me.chkDelRecipes.Text = "Delete Recipes..."
        '
        'chkDelNode
        '
        Me.chkDelNode.Location = New System.Drawing.Point(8, 12)
        Me.chkDelNode.Name = "chkDelNode"
        Me.chkDelNode.Size = New System.Drawing.Size(412, 20)
        Me.chkDelNode.TabIndex = 1
        Me.chkDelNode.Text = "Delete Node..."
        '
        'FormDelNode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.PapayaWhip
        Me.ClientSize = New System.Drawing.Size(440, 129)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelDelNode, Me.btnCancel, Me.btnDelete})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDelNode"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Delete Node"
        Me.PanelDelNode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ReSize1 As SelreLio.Windows.Forms.ReSize
    Friend WithEvents chkDelRecipes As System.Windows.Forms.CheckBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents PanelDelNode As System.Windows.Forms.Panel
    Friend WithEvents chkDelNode As System.Windows.Forms.CheckBox
End Class
