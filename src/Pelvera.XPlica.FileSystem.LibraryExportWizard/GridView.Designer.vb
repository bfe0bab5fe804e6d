Partial Class GridView

#Region " Designer "

    Friend WithEvents ContentGrid As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    Friend WithEvents ViewOptionBox As System.Windows.Forms.CheckBox
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GridView))
        Me.ContentGrid = New AxVSFlex7U.AxVSFlexGrid
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ViewOptionBox = New System.Windows.Forms.CheckBox
        Me.ActionButton = New System.Windows.Forms.Button
        Me.AddButton = New System.Windows.Forms.Button
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContentGrid
        '
        Me.ContentGrid.DataSource = Nothing
        Me.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGrid.Location = New System.Drawing.Point(0, 0)
        Me.ContentGrid.Name = "ContentGrid"
        Me.ContentGrid.OcxState = CType(resources.GetObject("ContentGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ContentGrid.Size = New System.Drawing.Size(544, 194)
        Me.ContentGrid.TabIndex = 0
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.ViewOptionBox)
        Me.ActionPanel.Controls.Add(Me.ActionButton)
        Me.ActionPanel.Controls.Add(Me.AddButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 194)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(544, 30)
        Me.ActionPanel.TabIndex = 1
        '
        'ViewOptionBox
        '
        Me.ViewOptionBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewOptionBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ViewOptionBox.Location = New System.Drawing.Point(0, 6)
        Me.ViewOptionBox.Name = "ViewOptionBox"
        Me.ViewOptionBox.Size = New System.Drawing.Size(376, 18)
        Me.ViewOptionBox.TabIndex = 0
        Me.ViewOptionBox.Text = "Option"
        '
        'ActionButton
        '
        Me.ActionButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ActionButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ActionButton.Location = New System.Drawing.Point(469, 6)
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.TabIndex = 2
        Me.ActionButton.Text = "&Remove"
        '
        'AddButton
        '
        Me.AddButton.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.AddButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddButton.Location = New System.Drawing.Point(395, 6)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.TabIndex = 1
        Me.AddButton.Text = "&Add..."
        '
        'GridView
        '
        Me.Controls.Add(Me.ContentGrid)
        Me.Controls.Add(Me.ActionPanel)
        Me.Name = "GridView"
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region ' Designer

End Class ' Class GridView
