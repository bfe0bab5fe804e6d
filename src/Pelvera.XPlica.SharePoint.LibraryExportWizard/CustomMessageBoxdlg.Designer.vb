Partial Class CustomMessageBoxdlg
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

	Friend WithEvents pnlButtons As System.Windows.Forms.Panel
	Friend WithEvents rtMessage As System.Windows.Forms.RichTextBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.pnlButtons = New System.Windows.Forms.Panel()
		Me.rtMessage = New System.Windows.Forms.RichTextBox()
		Me.SuspendLayout()
		'
		'pnlButtons
		'
		Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlButtons.Location = New System.Drawing.Point(0, 145)
		Me.pnlButtons.Name = "pnlButtons"
		Me.pnlButtons.Size = New System.Drawing.Size(294, 30)
		Me.pnlButtons.TabIndex = 0
		'
		'rtMessage
		'
		Me.rtMessage.BackColor = System.Drawing.SystemColors.Control
		Me.rtMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.rtMessage.Location = New System.Drawing.Point(58, 16)
		Me.rtMessage.Name = "rtMessage"
		Me.rtMessage.ReadOnly = True
		Me.rtMessage.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
		Me.rtMessage.Size = New System.Drawing.Size(78, 64)
		Me.rtMessage.TabIndex = 1
		Me.rtMessage.Text = ""
		'
		'CustomMessageBoxdlg
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(294, 175)
		Me.Controls.Add(Me.rtMessage)
		Me.Controls.Add(Me.pnlButtons)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "CustomMessageBoxdlg"
		Me.ResumeLayout(False)

	End Sub
End Class
