''' <summary>
''' One page of a task's activity log, shown as a tab of the log viewer: its name (the tab's
''' title and the name the activity viewer knows it by), a description (the tab's tool tip) and
''' whether it has been loaded for the run on show.
''' </summary>
Public Class ActivityPageView
    Inherits System.Windows.Forms.UserControl

#Region " Variables "

    Private _pageViewName As String = ""
    Private _description As String = ""
    Private _isLoaded As Boolean = False

#End Region

#Region " Constructor "

    Public Sub New()
        Me.New("")
    End Sub

    Public Sub New(ByVal pageViewName As String)
        MyBase.New()
        InitializeComponent()
        Me.PageViewName = pageViewName
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ActivityPageView"
        Me.Size = New System.Drawing.Size(400, 240)
        Me.ResumeLayout(False)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The page's name; it is also the control's Name.
    ''' </summary>
    Public Property PageViewName() As String
        Get
            Return _pageViewName
        End Get
        Set(ByVal Value As String)
            _pageViewName = IIf(Value Is Nothing, "", Value).ToString()
            If _pageViewName.Length > 0 Then
                Me.Name = _pageViewName
            End If
        End Set
    End Property

    ''' <summary>
    ''' What the page shows, in a few words.
    ''' </summary>
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = IIf(Value Is Nothing, "", Value).ToString()
        End Set
    End Property

    ''' <summary>
    ''' True once the page holds the log of the run on show; cleared to load it again.
    ''' </summary>
    Public Property IsLoaded() As Boolean
        Get
            Return _isLoaded
        End Get
        Set(ByVal Value As Boolean)
            _isLoaded = Value
        End Set
    End Property

#End Region

End Class
