<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmApplyTo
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents lvwApplyTo As System.Windows.Forms.ListView
    Friend WithEvents lvwCheck As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwDestination As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.lvwApplyTo = New System.Windows.Forms.ListView
        Me.lvwCheck = New System.Windows.Forms.ColumnHeader
        Me.lvwSource = New System.Windows.Forms.ColumnHeader
        Me.lvwDestination = New System.Windows.Forms.ColumnHeader
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(460, 30)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Select the source and destination libraries to which the settings apply."
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep1.Location = New System.Drawing.Point(0, 30)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(460, 2)
        Me.grpSep1.TabIndex = 4
        Me.grpSep1.TabStop = False
        '
        'lvwApplyTo
        '
        Me.lvwApplyTo.CheckBoxes = True
        Me.lvwApplyTo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwCheck, Me.lvwSource, Me.lvwDestination})
        Me.lvwApplyTo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwApplyTo.FullRowSelect = True
        Me.lvwApplyTo.GridLines = True
        Me.lvwApplyTo.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwApplyTo.Location = New System.Drawing.Point(0, 32)
        Me.lvwApplyTo.Name = "lvwApplyTo"
        Me.lvwApplyTo.Size = New System.Drawing.Size(460, 200)
        Me.lvwApplyTo.TabIndex = 0
        Me.lvwApplyTo.View = System.Windows.Forms.View.Details
        '
        'lvwCheck
        '
        Me.lvwCheck.Text = ""
        Me.lvwCheck.Width = 24
        '
        'lvwSource
        '
        Me.lvwSource.Text = "Source library"
        Me.lvwSource.Width = 210
        '
        'lvwDestination
        '
        Me.lvwDestination.Text = "Destination library"
        Me.lvwDestination.Width = 210
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.GroupBox1)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 232)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(460, 34)
        Me.pnlButtons.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 2)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(300, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(380, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'frmApplyTo
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(460, 266)
        Me.Controls.Add(Me.lvwApplyTo)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpSep1)
        Me.Controls.Add(Me.lblTitle)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmApplyTo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Apply to"
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
