' Hosts a form whose grid is initialized and loaded by an injected summary viewer on the form's
' first activation. Both constructors route the grid's key, focus, double-click and resize events
' to Grid handlers, and the task-name constructor also builds a model and gives it to the
' controller.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard

Public Class TaskSummaryViewer

    Dim Model As WizardModel
    Dim _controller As IGridViewController
    Private _summaryViewer As ITaskSummaryViewer

    Sub New()
        InitializeComponent()

        AddHandler ContentGrid.KeyDownEvent, AddressOf Grid.OnGridKeyDown
        AddHandler ContentGrid.Enter, AddressOf Grid.OnGridGotFocus
        AddHandler ContentGrid.Leave, AddressOf Grid.OnGridLostFocus
        AddHandler ContentGrid.DblClick, AddressOf Grid.OnGridRowExpanded
        AddHandler ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize

    End Sub

    Sub New(ByVal exportTaskName As String, ByVal controller As IGridViewController)
        InitializeComponent()

        Model = New WizardModel("XPlicaGlobalSettings.mdb")
        Model.ExportTaskName = exportTaskName

        Me._controller = controller
        ' The controller must not be Nothing, since its Model is assigned directly.
        Me._controller.Model = Model

        AddHandler ContentGrid.KeyDownEvent, AddressOf Grid.OnGridKeyDown
        AddHandler ContentGrid.Enter, AddressOf Grid.OnGridGotFocus
        AddHandler ContentGrid.Leave, AddressOf Grid.OnGridLostFocus
        AddHandler ContentGrid.DblClick, AddressOf Grid.OnGridRowExpanded
        AddHandler ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize
    End Sub


    ''' <summary>
    ''' Assign this before the first activation, because a viewer set later is never initialized or
    ''' loaded.
    ''' </summary>
    WriteOnly Property SummaryViewer() As Pelvera.XPlica.ITaskSummaryViewer

        Set(ByVal Value As Pelvera.XPlica.ITaskSummaryViewer)
            _summaryViewer = Value
        End Set

    End Property

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)

        ' A Static local in an instance method keeps one flag per form, so later activations skip
        ' everything, including MyBase.OnActivated.
        Static init As Boolean = False

        If Not init Then
            init = True
            MyBase.OnActivated(e)
            Refresh()

            If Not _summaryViewer Is Nothing Then
                _summaryViewer.Initialize(ContentGrid)
                _summaryViewer.Load()
            End If

        End If

    End Sub

End Class
