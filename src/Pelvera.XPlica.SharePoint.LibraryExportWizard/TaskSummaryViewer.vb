' Shows a summary of an export task in a flex grid. Initialize prepares the grid and opens the
' task's settings. Count reads those settings, and Load fills the grid from them and then disposes
' them. Count is therefore only meaningful between Initialize and Load, and each Load needs a
' fresh Initialize.
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint

Public Class TaskSummaryViewer
    Inherits TaskViewerBase

    Implements ITaskSummaryViewer

#Region "..Declarations.."

    Private _taskName As String
    Private LObjExportSettings As Exporting.ExportSettings

#End Region

#Region "..Constructor.."

    Public Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
        MyBase.New(processStatusUpdater)
    End Sub

#End Region

#Region "..Properties.."

    Public Property TaskName() As String Implements ITaskSummaryViewer.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the item count of the settings opened in Initialize; Load sets that field to Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return Me.LObjExportSettings.Items.Count
        End Get
    End Property

#End Region

#Region "..ITaskViewerBase Implementation.."

    Public Overrides Sub Initialize(ByVal ContentGrid As AxVSFlex7U.AxVSFlexGrid)
        MyBase.Initialize(ContentGrid)
        ' Columns and headers for source, destination, version and column settings, as the
        ' details viewer sets them; FillData's tab-separated rows need them.
        ExportManager.InitializeGrid(ContentGrid, True, True)
        ' Unlike the details viewer, no row count is computed here and no row-change handler is
        ' attached.
        LObjExportSettings = New Exporting.ExportSettings("XPlicaGlobalSettings.mdb", Me._taskName)
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            ExportManager.FillData(LObjExportSettings, ContentGrid, True, Me.processStatusUpdater, Me.StartProcessIndex, Me.TotalProcessCount)
        Finally
            ' The settings are released once the grid is filled or filling fails.
            LObjExportSettings.Dispose()
            LObjExportSettings = Nothing
        End Try
    End Sub

#End Region

End Class
