' Shows a task's export sources in a grid. Initialize builds a WizardModel for the task named by
' TaskName from the global settings database, gives the model and grid to a SummaryViewController,
' then loads the sources. Load passes the process status updater and its index range to the
' controller and has it fill the grid. TaskName must be set before Initialize, and Initialize must
' run before Load.
Imports AxVSFlex7U
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.SharePoint.Browsing

Public Class TaskSummaryViewer
    Inherits Pelvera.XPlica.TaskViewerBase
    Implements Pelvera.XPlica.ITaskSummaryViewer

    Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
        MyBase.New(processStatusUpdater)
    End Sub

    Private Model As WizardModel
    Private Controller As SummaryViewController
    Private _taskName As String
    Public Property TaskName() As String Implements Pelvera.XPlica.ITaskSummaryViewer.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Count() As Integer
        Get
            ' Before Initialize there is no model, so the count is 1.
            If Not Model Is Nothing Then
                Return Model.ExportSources.Count
            Else
                Return 1
            End If
        End Get
    End Property

    Public Overloads Overrides Sub Initialize(ByVal gridControl As AxVSFlex7U.AxVSFlexGrid)
        Me.contentGrid = gridControl

        Model = New WizardModel("XPlicaGlobalSettings.mdb")
        Model.ExportTaskName = _taskName
        Controller = New SummaryViewController
        Controller.Model = Model
        Controller.Initialize(Me.contentGrid)
        SetColAlignmentContentGrid(Me.contentGrid)

        Model.LoadExportSources()
    End Sub

    Public Overrides Sub Load()
        Controller.SetProcessStatusUpdater(processStatusUpdater, StartProcessIndex, TotalProcessCount)
        Controller.Load()
    End Sub

End Class
