Partial Public Class WelcomePage
	Inherits WizardPage

	Public Sub New(ByVal Parent As Object)
		MyBase.New(Parent)

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' Next is always allowed; Back keeps the base default of False.
	''' </summary>
	Public Overrides Function CanMoveNext() As Boolean
		Return True
	End Function
End Class
