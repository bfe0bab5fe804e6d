Imports System.IO
Imports Pelvera.SharePoint.Browsing

''' <summary>
''' What the activity viewers of every task kind share. A run of a task leaves its activity log in
''' a folder (ActivityLogPath): CSV logs and a base database, ActivityLogBaseFile. A subclass
''' puts its pages (ActivityPageView controls) into _taskActivityPages in its constructor, and the
''' log viewer then calls Initialize and Load with a page's name, and CancelLoad to stop it.
''' </summary>
Public MustInherit Class TaskActivityViewerBase
    Implements ITaskActivityViewer

    ''' <summary>
    ''' The name of the base database in a run's activity folder, used when no other base file
    ''' was set. Whatever runs a task creates the base file under this name.
    ''' </summary>
    Public Const ActivityLogBaseFileName As String = "ActivityLog.mdb"

#Region " Variables "

    ''' <summary>The pages of the viewer, each an ActivityPageView, in the order they show.</summary>
    Protected _taskActivityPages As ArrayList = New ArrayList

    Private _taskName As String = ""
    Private _activityLogPath As String = ""
    Private _activityLogBaseFile As String
    Private _processStatusUpdater As SPProcessStatusUpdater

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        ' Stands in until the log viewer gives its own updater: status calls then go nowhere.
        _processStatusUpdater = New SPProcessStatusUpdater
    End Sub

#End Region

#Region " Properties "

    Public Property TaskName() As String Implements ITaskActivityViewer.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = IIf(Value Is Nothing, "", Value).ToString()
        End Set
    End Property

    ''' <summary>
    ''' The folder of the run's activity log.
    ''' </summary>
    Public Property ActivityLogPath() As String Implements ITaskActivityViewer.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
        Set(ByVal Value As String)
            _activityLogPath = IIf(Value Is Nothing, "", Value).ToString()
        End Set
    End Property

    ''' <summary>
    ''' The base database of the run: the one set, or else ActivityLogBaseFileName in
    ''' ActivityLogPath; "" while neither is known. Setting "" or Nothing goes back to the
    ''' default.
    ''' </summary>
    Public Property ActivityLogBaseFile() As String
        Get
            If _activityLogBaseFile IsNot Nothing AndAlso _activityLogBaseFile.Length > 0 Then
                Return _activityLogBaseFile
            End If
            If _activityLogPath.Length = 0 Then
                Return ""
            End If
            ' The log folder may end with a separator or not; paths keep the backslashes the
            ' callers write.
            Return _activityLogPath.TrimEnd("\"c, "/"c) & "\" & ActivityLogBaseFileName
        End Get
        Set(ByVal Value As String)
            _activityLogBaseFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The pages of the viewer, each an ActivityPageView.
    ''' </summary>
    Public ReadOnly Property TaskActivityPages() As ArrayList Implements ITaskActivityViewer.TaskActivityPages
        Get
            Return _taskActivityPages
        End Get
    End Property

    ''' <summary>
    ''' The updater that page loads report their status and progress to.
    ''' </summary>
    Protected ReadOnly Property processStatusUpdater() As SPProcessStatusUpdater
        Get
            Return _processStatusUpdater
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Gives the updater of the log viewer that shows the pages. Nothing keeps the current one.
    ''' </summary>
    Public Sub SetProcessStatusUpdater(ByVal updater As SPProcessStatusUpdater)
        If Not updater Is Nothing Then
            _processStatusUpdater = updater
        End If
    End Sub

    ''' <summary>
    ''' The page of that name, or Nothing.
    ''' </summary>
    Protected Function FindPageView(ByVal pageViewName As String) As ActivityPageView
        For Each page As Object In _taskActivityPages
            If TypeOf page Is ActivityPageView AndAlso _
                    String.Compare(CType(page, ActivityPageView).PageViewName, pageViewName, True) = 0 Then
                Return CType(page, ActivityPageView)
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region " ITaskActivityViewer Members "

    ''' <summary>
    ''' Prepares a page for a new load: the page counts as not loaded until Load has run.
    ''' Subclasses set up the page's grid after calling this.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal pageViewName As String) Implements ITaskActivityViewer.Initialize
        Dim page As ActivityPageView = FindPageView(pageViewName)
        If Not page Is Nothing Then
            page.IsLoaded = False
        End If
    End Sub

    ''' <summary>
    ''' Loads a page. The base only checks that the activity folder is known; subclasses fill the
    ''' page after calling this.
    ''' </summary>
    Public Overridable Sub Load(ByVal pageViewName As String) Implements ITaskActivityViewer.Load
        If _activityLogPath.Length > 0 AndAlso Not Directory.Exists(_activityLogPath) Then
            ErrorLog.WriteToLog("TaskActivityViewerBase", "Load", pageViewName, "The activity log folder " & _activityLogPath & " does not exist.")
        End If
    End Sub

    ''' <summary>
    ''' Asks the load of a page to stop; True when the request was taken. The base has nothing
    ''' running, so it only reports True.
    ''' </summary>
    Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean Implements ITaskActivityViewer.CancelLoad
        Return True
    End Function

#End Region

End Class
