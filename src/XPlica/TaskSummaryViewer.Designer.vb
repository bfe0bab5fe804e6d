Option Strict Off
Option Explicit On
Partial Class TaskSummaryViewer
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	Friend WithEvents ContentGrid As AxVSFlex7U.AxVSFlexGrid
	Friend WithEvents lblExportOption As System.Windows.Forms.Label

    Friend WithEvents TaskPropertyPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TaskSummaryViewer))
        Me.ContentGrid = New AxVSFlex7U.AxVSFlexGrid()
        Me.TaskPropertyPanel = New System.Windows.Forms.Panel()
        Me.lblExportOption = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblExportTaskName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.cmdClose = New System.Windows.Forms.Button()
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TaskPropertyPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContentGrid
        '
        Me.ContentGrid.DataSource = Nothing
        Me.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGrid.Location = New System.Drawing.Point(0, 52)
        Me.ContentGrid.Name = "ContentGrid"
        Me.ContentGrid.OcxState = CType(resources.GetObject("ContentGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ContentGrid.Size = New System.Drawing.Size(611, 319)
        Me.ContentGrid.TabIndex = 0
        '
        'TaskPropertyPanel
        '
        Me.TaskPropertyPanel.Controls.Add(Me.lblExportOption)
        Me.TaskPropertyPanel.Controls.Add(Me.Label3)
        Me.TaskPropertyPanel.Controls.Add(Me.lblExportTaskName)
        Me.TaskPropertyPanel.Controls.Add(Me.Label1)
        Me.TaskPropertyPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskPropertyPanel.Location = New System.Drawing.Point(0, 0)
        Me.TaskPropertyPanel.Name = "TaskPropertyPanel"
        Me.TaskPropertyPanel.Size = New System.Drawing.Size(611, 52)
        Me.TaskPropertyPanel.TabIndex = 1
        '
        'lblExportOption
        '
        Me.lblExportOption.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExportOption.Location = New System.Drawing.Point(108, 29)
        Me.lblExportOption.Name = "lblExportOption"
        Me.lblExportOption.Size = New System.Drawing.Size(492, 16)
        Me.lblExportOption.TabIndex = 10
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Export Option:"
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExportTaskName.Location = New System.Drawing.Point(108, 8)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(492, 16)
        Me.lblExportTaskName.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Export Task Name:"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdClose)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 371)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(611, 36)
        Me.ActionPanel.TabIndex = 2
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(528, 7)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "&Close"
        '
        'TaskSummaryViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(611, 407)
        Me.Controls.Add(Me.ContentGrid)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.TaskPropertyPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TaskSummaryViewer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Summary Viewer"
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TaskPropertyPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
