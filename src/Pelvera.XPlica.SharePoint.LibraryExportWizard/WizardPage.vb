Imports Pelvera.XPlica.SharePoint.Exporting
Imports System.ComponentModel

Partial Public Class WizardPage
	Inherits System.Windows.Forms.UserControl

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		mblnHasDataChanged = True	'Set the values to refresh in the initial load
		' A new control has no parent yet, so this is Nothing and ExportSettings returns
		' Nothing for pages built this way.
		mobjParentForm = Me.Parent
	End Sub

	Public Sub New(ByVal Parent As Object)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		mblnHasDataChanged = True	'Set the values to refresh in the initial load
		mobjParentForm = Parent
	End Sub

#Region " Variables "
	Private mstrTitle As String
	Private mstrDescription As String
	Private mobjParentForm As Object 'Collects the reference of the parent form
	Private mblnHasDataChanged As Boolean
	Private mblnIsDirty As Boolean
#End Region

#Region " Properties "
	Public Property ViewTitle() As String 'Property to collect the page title
		Get
			Return mstrTitle
		End Get
		Set(ByVal Value As String)
			mstrTitle = Value
		End Set
	End Property

	Public Property ViewDescription() As String 'Property to collect the page description
		Get
			Return mstrDescription
		End Get
		Set(ByVal Value As String)
			mstrDescription = Value
		End Set
	End Property
	<Browsable(False)> Public Property ExportSettings() As ExportSettings
		Get
			If IsNothing(mobjParentForm) Then Return Nothing

			' Late-bound: the parent must expose an ExportSettings property, resolved at run
			' time.
			Return mobjParentForm.ExportSettings
		End Get
		Set(ByVal Value As ExportSettings)
			If IsNothing(mobjParentForm) Then Exit Property

			mobjParentForm.ExportSettings = Value
		End Set
	End Property

	Public Property HasDataChanged() As Boolean
		Get
			Return mblnHasDataChanged
		End Get
		Set(ByVal Value As Boolean)
			mblnHasDataChanged = Value
		End Set
	End Property

	Public Property IsDirty() As Boolean
		Get
			Return mblnIsDirty
		End Get
		Set(ByVal Value As Boolean)
			mblnIsDirty = Value
		End Set
	End Property

#End Region

#Region " Methods "

	''' <summary>
	''' Navigation is blocked by default; pages override these to allow Back or Next.
	''' </summary>
	Public Overridable Function CanMoveBack() As Boolean
		Return False
	End Function

	Public Overridable Function CanMoveNext() As Boolean
		Return False
	End Function

	Public Overridable Sub Initialize()
		'Used to initialize the objects used by the wizard page
	End Sub

#End Region

End Class

Public Class WizardPages
	Inherits CollectionBase

	Default Public ReadOnly Property Item(ByVal Index As Integer) As WizardPage
		Get
			Return CType(Me.InnerList(Index), WizardPage)
		End Get
	End Property

	''' <summary>
	''' Clears both flags, overriding the True set in the constructor, so pages added here start
	''' unchanged and clean.
	''' </summary>
	Function Add(ByVal Page As WizardPage) As WizardPage
		Page.IsDirty = False
		Page.HasDataChanged = False
		Me.InnerList.Add(Page)
		Return Page
	End Function
End Class
