' Serves as a base wizard page: it holds a page name, banner texts, a navigator and a wizard
' model, and offers empty overridable Initialize, Load and Save hooks for subclasses. Activate
' shows the page filling its host, reruns Initialize then Load only while the page is marked
' dirty, clears that flag, and asks the navigator to update its buttons. Deactivate only hides the
' page. The model is set from outside and read by subclasses through InternalModel.
Partial Public Class FormView
    Implements IView

    Private _viewName As String
    Private _bannerText As String
    Private _smallBannerText As String
    ''' <summary>
    ''' Starts False, so Activate skips Initialize and Load until a caller marks the page dirty.
    ''' </summary>
    Private _isDirty As Boolean
    Private _navigator As INavigator
    Private _model As WizardModel


    ''' <summary>
    ''' The navigator stays unset here, so Navigator must be assigned before Activate runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        _viewName = "Unnamed"
        _bannerText = String.Empty
        _smallBannerText = String.Empty
        _navigator = Nothing
    End Sub

    Public Sub New(ByVal viewName As String, ByVal bannerText As String, ByVal smallBannerText As String, ByRef navigator As INavigator)
        InitializeComponent()
        _viewName = viewName
        _bannerText = bannerText
        _smallBannerText = smallBannerText
        _navigator = navigator
    End Sub

    Public ReadOnly Property ViewName() As String Implements IView.ViewName
        Get
            Return _viewName
        End Get
    End Property

    Public ReadOnly Property BannerText() As String Implements IView.BannerText
        Get
            Return _bannerText
        End Get
    End Property

    Public ReadOnly Property SmallBannerText() As String Implements IView.SmallBannerText
        Get
            Return _smallBannerText
        End Get
    End Property

    Public Property IsDirty() As Boolean Implements IView.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal Value As Boolean)
            _isDirty = Value
        End Set
    End Property

    Public Property Navigator() As INavigator Implements IView.Navigator
        Get
            Return _navigator
        End Get
        Set(ByVal Value As INavigator)
            _navigator = Value
        End Set
    End Property

    ''' <summary>
    ''' Activate calls Initialize before Load; Save is never called from this class.
    ''' </summary>
    Public Overridable Sub Initialize() Implements IView.Initialize

    End Sub

    Public Overridable Sub Load() Implements IView.Load

    End Sub

    Public Overridable Sub Save() Implements IView.Save

    End Sub

    Public Overridable Overloads Sub Activate() Implements IView.Activate
        Me.Show()
        Me.BringToFront()
        Me.Dock = DockStyle.Fill
        If IsDirty Then
            Initialize()
            Load()
            IsDirty = False
        End If
        ' The cast means a subclass must implement IWizardViewTransition, or Activate fails here.
        Navigator.SetButtonVisibility(CType(Me, IWizardViewTransition))
    End Sub

    Public Overridable Overloads Sub Deactivate() Implements IView.Deactivate
        Me.Hide()
    End Sub

    Public WriteOnly Property Model() As WizardModel
        Set(ByVal Value As WizardModel)
            _model = Value
        End Set
    End Property

    Protected ReadOnly Property InternalModel() As WizardModel
        Get
            Return _model
        End Get
    End Property

End Class
