Imports AxVSFlex7U
Imports Pelvera.SharePoint.Browsing

''' <summary>
''' What the summary and details viewers of a saved task share: the grid they fill, the status
''' updater they report their progress to and the share of the overall progress their load
''' covers. A viewer is used as: set its task, Initialize(grid), then Load; CancelLoad stops a
''' load that is running.
''' </summary>
Public MustInherit Class TaskViewerBase
    Implements ITaskViewer

#Region " Variables "

    Private _processStatusUpdater As SPProcessStatusUpdater
    Private _contentGrid As AxVSFlexGrid
    Private _cancelLoad As Boolean
    Private _startProcessIndex As Integer = 0
    ''' <summary>0 until the caller sets it; TotalProcessCount then reports Count.</summary>
    Private _totalProcessCount As Integer = 0

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Without an updater (Nothing) the viewer reports to one of its own that shows no dialog, so
    ''' the status calls of a load need no check.
    ''' </summary>
    Public Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
        MyBase.New()
        If processStatusUpdater Is Nothing Then
            processStatusUpdater = New SPProcessStatusUpdater
        End If
        _processStatusUpdater = processStatusUpdater
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The number of items the viewer shows. The base counts the body rows of the grid, 0 before
    ''' Initialize.
    ''' </summary>
    Public Overridable ReadOnly Property Count() As Integer
        Get
            If _contentGrid Is Nothing Then
                Return 0
            End If
            Return Math.Max(0, _contentGrid.Rows - _contentGrid.FixedRows)
        End Get
    End Property

    ''' <summary>
    ''' Set to stop a running load; Load clears it when it starts.
    ''' </summary>
    Public Overridable Property CancelLoad() As Boolean
        Get
            Return _cancelLoad
        End Get
        Set(ByVal Value As Boolean)
            _cancelLoad = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid the viewer fills, given by Initialize.
    ''' </summary>
    Public Property ContentGrid() As AxVSFlexGrid
        Get
            Return _contentGrid
        End Get
        Set(ByVal Value As AxVSFlexGrid)
            _contentGrid = Value
        End Set
    End Property

    ''' <summary>
    ''' Where the progress of this viewer's load starts when several loads share one progress
    ''' bar, counted in items; 0 when the load has the bar to itself.
    ''' </summary>
    Public Property StartProcessIndex() As Integer
        Get
            Return _startProcessIndex
        End Get
        Set(ByVal Value As Integer)
            _startProcessIndex = Math.Max(0, Value)
        End Set
    End Property

    ''' <summary>
    ''' The number of items the whole progress bar stands for. Unless the caller sets it, it is
    ''' the viewer's own Count (at least 1, so that it can divide).
    ''' </summary>
    Public Property TotalProcessCount() As Integer
        Get
            If _totalProcessCount > 0 Then
                Return _totalProcessCount
            End If
            Return Math.Max(1, Count)
        End Get
        Set(ByVal Value As Integer)
            _totalProcessCount = Math.Max(0, Value)
        End Set
    End Property

    ''' <summary>
    ''' The updater the load reports its status and progress to.
    ''' </summary>
    Protected ReadOnly Property processStatusUpdater() As SPProcessStatusUpdater
        Get
            Return _processStatusUpdater
        End Get
    End Property

#End Region

#Region " ITaskViewer Members "

    ''' <summary>
    ''' Takes the grid to fill and clears a cancel left from an earlier load. Subclasses set up
    ''' the grid's columns after calling this.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal ContentGrid As AxVSFlexGrid) Implements ITaskViewer.Initialize
        If ContentGrid Is Nothing Then
            Throw New ArgumentNullException("ContentGrid")
        End If
        _contentGrid = ContentGrid
        _cancelLoad = False
    End Sub

    ''' <summary>
    ''' Starts a load: Initialize must have run. Subclasses fill the grid after calling this.
    ''' </summary>
    Public Overridable Sub Load() Implements ITaskViewer.Load
        If _contentGrid Is Nothing Then
            Throw New InvalidOperationException("Initialize must be called before Load.")
        End If
        _cancelLoad = False
    End Sub

#End Region

End Class
