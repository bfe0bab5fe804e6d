' Shows the export sources of a named export task in a grid. Initialize builds a WizardModel over
' the global settings database and hands it to a SummaryViewController, which sets up the grid
' columns. It then loads the export sources so Count is ready. Load then gives the controller the
' status updater and its process range, and the controller fills the grid. TaskName must be set
' before Initialize, and Initialize must run before Load.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Security.Principal
Imports Pelvera.Application
Imports Pelvera.Application.IO
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Data
Imports Pelvera.SharePoint
Imports Pelvera.SharePoint.Administration
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.SPFile
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.Portal
Imports Pelvera.XPlica.FileSystem

Public Class TaskDetailsViewer : Inherits TaskViewerBase
    Implements ITaskDetailsViewer

#Region "Private Variables"
    Private _taskName As String

    ''' <summary>
    ''' Row count for the base viewer; it stays zero until Initialize has loaded the export sources.
    ''' </summary>
    Private _count As Integer = 0
    Private _cancelLoad As Boolean
    Private adoCnGlobalSettings As AdoConnection
    Private adoRsLibrarySourceLists As AdoRecordset

    Private Model As WizardModel
    Private Controller As SummaryViewController
    Private Const _GlobalSettingsFile As String = "XPlicaGlobalSettings.mdb"

#End Region

#Region " Constructor "
    Public Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
        MyBase.New(processStatusUpdater)
    End Sub

#End Region

#Region " ITaskDetailsViewer Members "

    ''' <summary>
    ''' gets the number of rows.
    ''' </summary>
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return _count
        End Get
    End Property



    ''' <summary>
    ''' 	Gets or sets the name of the Task.
    ''' </summary>
    Public Property TaskName() As String Implements ITaskDetailsViewer.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = Value
        End Set
    End Property


    ''' <summary>
    ''' sets the boolean value for canceling the load.
    ''' </summary>
    Public Overrides Property CancelLoad() As Boolean
        Get
            Return _cancelLoad
        End Get
        Set(ByVal Value As Boolean)
            _cancelLoad = Value
            ' Before Initialize no controller exists, so the flag is only kept in _cancelLoad and
            ' is not passed to the controller created later.
            If Not Controller Is Nothing Then
                Controller.CancelLoad = Value
            End If
        End Set
    End Property

#End Region

#Region " ITaskViewer Members "

    Public Overrides Sub Initialize(ByVal ContentGrid As AxVSFlex7U.AxVSFlexGrid)
        MyBase.Initialize(ContentGrid)


        Model = New WizardModel(_GlobalSettingsFile)
        ' The task name is copied once here, so later changes to TaskName do not reach this model.
        Model.ExportTaskName = _taskName

        ' Loads the values of column headers and sets the width of column headers.

        Controller = New SummaryViewController
        Controller.Model = Model
        ' Model is assigned first because the controller is initialised against it.
        Controller.Initialize(ContentGrid)
        Grid.SetColAlignmentContentGrid(ContentGrid)
        Model.LoadExportSources()
        ' Count is a snapshot taken at Initialize and is not refreshed by Load.
        _count = Model.ExportSources.Count
    End Sub


    Public Overrides Sub Load()
        ' Relies on Controller from Initialize; StartProcessIndex and TotalProcessCount, from the
        ' base viewer, tell the controller which slice of overall progress to report.
        Controller.SetProcessStatusUpdater(processStatusUpdater, StartProcessIndex, TotalProcessCount)
        Controller.Load()
    End Sub

#End Region
End Class
