<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeLocation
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
    Friend WithEvents pnlLocation As System.Windows.Forms.Panel
    Friend WithEvents lblSourceLibrary As System.Windows.Forms.Label
    Friend WithEvents txtSourceLibrary As System.Windows.Forms.TextBox
    Friend WithEvents lblSelectedDestination As System.Windows.Forms.Label
    Friend WithEvents txtSelectedDestination As System.Windows.Forms.TextBox
    Friend WithEvents lblNewDestination As System.Windows.Forms.Label
    Friend WithEvents txtNewDestination As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents optCopy As System.Windows.Forms.RadioButton
    Friend WithEvents optMove As System.Windows.Forms.RadioButton
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.pnlLocation = New System.Windows.Forms.Panel
        Me.lblSourceLibrary = New System.Windows.Forms.Label
        Me.txtSourceLibrary = New System.Windows.Forms.TextBox
        Me.lblSelectedDestination = New System.Windows.Forms.Label
        Me.txtSelectedDestination = New System.Windows.Forms.TextBox
        Me.lblNewDestination = New System.Windows.Forms.Label
        Me.txtNewDestination = New System.Windows.Forms.TextBox
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.optCopy = New System.Windows.Forms.RadioButton
        Me.optMove = New System.Windows.Forms.RadioButton
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.pnlLocation.SuspendLayout()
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
        Me.lblTitle.Text = "Copy or move the items of the selected destination to another library or folder."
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
        'pnlLocation
        '
        Me.pnlLocation.Controls.Add(Me.lblSourceLibrary)
        Me.pnlLocation.Controls.Add(Me.txtSourceLibrary)
        Me.pnlLocation.Controls.Add(Me.lblSelectedDestination)
        Me.pnlLocation.Controls.Add(Me.txtSelectedDestination)
        Me.pnlLocation.Controls.Add(Me.lblNewDestination)
        Me.pnlLocation.Controls.Add(Me.txtNewDestination)
        Me.pnlLocation.Controls.Add(Me.cmdBrowse)
        Me.pnlLocation.Controls.Add(Me.optCopy)
        Me.pnlLocation.Controls.Add(Me.optMove)
        Me.pnlLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLocation.Location = New System.Drawing.Point(0, 32)
        Me.pnlLocation.Name = "pnlLocation"
        Me.pnlLocation.Size = New System.Drawing.Size(460, 150)
        Me.pnlLocation.TabIndex = 0
        '
        'lblSourceLibrary
        '
        Me.lblSourceLibrary.Location = New System.Drawing.Point(6, 10)
        Me.lblSourceLibrary.Name = "lblSourceLibrary"
        Me.lblSourceLibrary.Size = New System.Drawing.Size(120, 18)
        Me.lblSourceLibrary.TabIndex = 0
        Me.lblSourceLibrary.Text = "Source library:"
        '
        'txtSourceLibrary
        '
        Me.txtSourceLibrary.Location = New System.Drawing.Point(130, 8)
        Me.txtSourceLibrary.Name = "txtSourceLibrary"
        Me.txtSourceLibrary.ReadOnly = True
        Me.txtSourceLibrary.Size = New System.Drawing.Size(322, 21)
        Me.txtSourceLibrary.TabIndex = 1
        Me.txtSourceLibrary.TabStop = False
        '
        'lblSelectedDestination
        '
        Me.lblSelectedDestination.Location = New System.Drawing.Point(6, 38)
        Me.lblSelectedDestination.Name = "lblSelectedDestination"
        Me.lblSelectedDestination.Size = New System.Drawing.Size(120, 18)
        Me.lblSelectedDestination.TabIndex = 2
        Me.lblSelectedDestination.Text = "Selected destination:"
        '
        'txtSelectedDestination
        '
        Me.txtSelectedDestination.Location = New System.Drawing.Point(130, 36)
        Me.txtSelectedDestination.Name = "txtSelectedDestination"
        Me.txtSelectedDestination.ReadOnly = True
        Me.txtSelectedDestination.Size = New System.Drawing.Size(322, 21)
        Me.txtSelectedDestination.TabIndex = 3
        Me.txtSelectedDestination.TabStop = False
        '
        'lblNewDestination
        '
        Me.lblNewDestination.Location = New System.Drawing.Point(6, 66)
        Me.lblNewDestination.Name = "lblNewDestination"
        Me.lblNewDestination.Size = New System.Drawing.Size(120, 18)
        Me.lblNewDestination.TabIndex = 4
        Me.lblNewDestination.Text = "&New destination:"
        '
        'txtNewDestination
        '
        Me.txtNewDestination.Location = New System.Drawing.Point(130, 64)
        Me.txtNewDestination.Name = "txtNewDestination"
        Me.txtNewDestination.Size = New System.Drawing.Size(292, 21)
        Me.txtNewDestination.TabIndex = 5
        '
        'cmdBrowse
        '
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Location = New System.Drawing.Point(426, 63)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(26, 23)
        Me.cmdBrowse.TabIndex = 6
        Me.cmdBrowse.Text = "..."
        '
        'optCopy
        '
        Me.optCopy.Checked = True
        Me.optCopy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCopy.Location = New System.Drawing.Point(130, 96)
        Me.optCopy.Name = "optCopy"
        Me.optCopy.Size = New System.Drawing.Size(300, 18)
        Me.optCopy.TabIndex = 7
        Me.optCopy.TabStop = True
        Me.optCopy.Text = "Co&py the items to the new destination"
        '
        'optMove
        '
        Me.optMove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optMove.Location = New System.Drawing.Point(130, 120)
        Me.optMove.Name = "optMove"
        Me.optMove.Size = New System.Drawing.Size(300, 18)
        Me.optMove.TabIndex = 8
        Me.optMove.Text = "&Move the items to the new destination"
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.GroupBox1)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 182)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(460, 34)
        Me.pnlButtons.TabIndex = 1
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
        'frmChangeLocation
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(460, 216)
        Me.Controls.Add(Me.pnlLocation)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpSep1)
        Me.Controls.Add(Me.lblTitle)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChangeLocation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy / Move"
        Me.pnlLocation.ResumeLayout(False)
        Me.pnlLocation.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
