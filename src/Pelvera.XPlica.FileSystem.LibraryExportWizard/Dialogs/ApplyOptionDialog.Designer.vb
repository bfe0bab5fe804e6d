Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplyOptionDialog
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

    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentView As System.Windows.Forms.ListView
    Friend WithEvents colHeader As System.Windows.Forms.ColumnHeader
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.ContentView = New System.Windows.Forms.ListView
        Me.colHeader = New System.Windows.Forms.ColumnHeader
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.chkSelectAll)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 262)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(294, 28)
        Me.ActionPanel.TabIndex = 1
        '
        'chkSelectAll
        '
        Me.chkSelectAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSelectAll.Location = New System.Drawing.Point(5, 4)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(92, 16)
        Me.chkSelectAll.TabIndex = 0
        Me.chkSelectAll.Text = "&Select All"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(215, 0)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "C&ancel"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(135, 0)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.DockPadding.All = 5
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(294, 24)
        Me.BannerPanel.TabIndex = 38
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(284, 14)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Select the URLs to apply settings"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.ContentView)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.DockPadding.All = 5
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 24)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(294, 238)
        Me.ContainerPanel.TabIndex = 0
        '
        'ContentView
        '
        Me.ContentView.CheckBoxes = True
        Me.ContentView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHeader})
        Me.ContentView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentView.FullRowSelect = True
        Me.ContentView.HideSelection = False
        Me.ContentView.Location = New System.Drawing.Point(5, 5)
        Me.ContentView.Name = "ContentView"
        Me.ContentView.Size = New System.Drawing.Size(284, 228)
        Me.ContentView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ContentView.TabIndex = 0
        Me.ContentView.View = System.Windows.Forms.View.Details
        '
        'colHeader
        '
        Me.colHeader.Text = "Source URL"
        Me.colHeader.Width = 274
        '
        'ApplyOptionDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(294, 290)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplyOptionDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select URLs"
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
