Partial Class WelcomePage
	Inherits WizardPage

	'UserControl overrides dispose to clean up the component list.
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

	Friend WithEvents lblWelcomeText As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.lblWelcomeText = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'lblWelcomeText
		'
		Me.lblWelcomeText.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblWelcomeText.Location = New System.Drawing.Point(0, 0)
		Me.lblWelcomeText.Name = "lblWelcomeText"
		Me.lblWelcomeText.Size = New System.Drawing.Size(544, 224)
		Me.lblWelcomeText.TabIndex = 0
		Me.lblWelcomeText.Text = "This wizard will guide you through the steps to create / edit a task that exports " & _
		"folders and files from a SharePoint Library to another SharePoint Library."
		'
		'WelcomePage
		'
		Me.Controls.Add(Me.lblWelcomeText)
		Me.Name = "WelcomePage"
		Me.ViewDescription = "This wizard helps you manage the export task settings."
		Me.ViewTitle = "Welcome to Export Task Wizard (To SharePoint Library)"
		Me.ResumeLayout(False)

	End Sub
End Class
