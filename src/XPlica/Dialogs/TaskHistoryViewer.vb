' Shows a dialog listing past task runs from the TaskHistory table of XPlicaGlobalSettings.mdb as
' an outline grid, with one node per task (bold while it has unread runs) and that task's runs
' beneath it, newest first. Loading and whole-task removal run inside processStatusUpdater's
' ProcessStart event, dispatched by process name, and they stop early once the cancel event sets
' _cancelLoad. The grid is the shared state: TaskHistoryIndex points at a row, and
' RetrieveTaskAttributes and RetrieveTaskHistoryAttributes copy that row into the fields that the
' ITask and ITaskHistory properties return. TaskHistoryItems keeps per-task run and unread counts,
' which are used to rewrite node captions without querying again. An ActivityLogViewer opened on a
' run row is handed this form, whose DoNext, DoPrevious and SetFlagAsRead step between rows and
' write the Unread flag back to the database.
Option Explicit On 

Imports System
Imports System.IO
Imports System.Text
Imports System.ComponentModel

Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Text
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica
Imports Pelvera.XPlica.FileSystem
Imports Pelvera.XPlica.SharePoint
Imports VSFlex7U

Namespace Dialogs
''' <summary>
''' The form passes itself to ActivityLogViewer, so its properties and navigation methods answer for
''' whichever grid row TaskHistoryIndex points at.
''' </summary>
Public Class TaskHistoryViewer
    Implements ITask, ITaskHistory, ITaskActivityController

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Initialize runs after InitializeComponent because it configures the grid that the
        ' designer code creates.
        Initialize()

    End Sub

    ''' <summary>
    ''' Task name and type of the current row, copied by RetrieveTaskAttributes from hidden columns
    ''' 5 and 6.
    ''' </summary>
    Private _taskName As String
    Private _taskType As TaskType
    ''' <summary>
    ''' Run details of the current row, set by RetrieveTaskHistoryAttributes; they stay empty when
    ''' the row is a task node.
    ''' </summary>
    Private _startTime, _endTime, _elapsedTime, _remarks As String
    Private _unread As Boolean
    Private _activityLogPath As String
    ''' <summary>
    ''' True when the current row is a task node rather than a run; it disables View Activity Log
    ''' and makes DoNext and DoPrevious skip the row.
    ''' </summary>
    Private _isRootNode As Boolean
    ''' <summary>
    ''' Set once a removal opens its records; callers read it through IsDirty to learn that history
    ''' changed.
    ''' </summary>
    Private _isDirty As Boolean = False

    ''' <summary>
    ''' Records whether the last mouse-up was the left button, so a double-click with another button
    ''' does not open a log.
    ''' </summary>
    Private bLeftButtonUsed As Boolean = False

    ''' <summary>
    ''' Progress counters for the load loop: processIndex counts runs added so far out of
    ''' processCount runs in the dated recordset.
    ''' </summary>
    Private processCount, processIndex As Integer
    Private WithEvents processStatusUpdater As New SPProcessStatusUpdater(True)
    ''' <summary>
    ''' Set by the cancel event and polled by the record loops in LoadTaskHistory and
    ''' RemoveTaskHistory, which stop after the current record.
    ''' </summary>
    Private _cancelLoad As Boolean = False

    ''' <summary>
    ''' Size of the date window in days; only runs starting on or after midnight of today minus this
    ''' value are loaded or removed.
    ''' </summary>
    Private TaskHistoryDays As Integer = 7
    ''' <summary>
    ''' Number of grid body rows, nodes and runs together; with one fixed header row, the index of
    ''' the last body row equals this count.
    ''' </summary>
    Private TaskHistoryCount As Integer
    ''' <summary>
    ''' Grid row that the navigation and attribute methods act on; it can differ from the grid's
    ''' selected Row until NavigateTaskHistory syncs them.
    ''' </summary>
    Private TaskHistoryIndex As Integer
    ''' <summary>
    ''' Maps a task name to its TaskHistoryItem so node captions can be rebuilt after a run is read
    ''' or removed.
    ''' </summary>
    Private TaskHistoryItems As New Hashtable
    ''' <summary>
    ''' Set only while the activity log dialog is open; DoNext and DoPrevious swap its
    ''' ActivityViewer.
    ''' </summary>
    Private logViewer As ActivityLogViewer

    ''' <summary>
    ''' Both viewers are created fresh in LoadTaskActivityLog, so moving onto a run of the other
    ''' task type can switch viewers.
    ''' </summary>
    Private TaskActivityViewerForFileSystem As ITaskActivityViewer
    Private TaskActivityViewerForSharePoint As ITaskActivityViewer
    ''' <summary>
    ''' This is a value type, so reading it from the Hashtable gives a copy; every change must be
    ''' stored back under the task name.
    ''' </summary>
    Private Structure TaskHistoryItem
        Public TaskHistoryCount As Integer
        Public TaskHistoryUnreadCount As Integer
        Public Sub New(ByVal historyCount As Integer, ByVal unreadCount As Integer)
            Me.TaskHistoryCount = historyCount
            Me.TaskHistoryUnreadCount = unreadCount
        End Sub
    End Structure

#Region " ITask Members "

    Public ReadOnly Property TaskName() As String Implements ITask.TaskName
        Get
            Return _taskName
        End Get
    End Property

    Public ReadOnly Property TaskType() As TaskType Implements ITask.TaskType
        Get
            Return _taskType
        End Get
    End Property

    ''' <summary>
    ''' Reads the task name and type from hidden columns 5 and 6 of row TaskHistoryIndex, which node
    ''' and run rows both carry. The guard tests the grid's selected Row, so callers set
    ''' TaskHistoryIndex from Row first. With no body rows the name stays empty, and
    ''' LoadTaskActivityLog and the single-run removal test for that.
    ''' </summary>
    Private Sub RetrieveTaskAttributes()
        _taskName = String.Empty   'Mandatory
        _taskType = TaskType.TreeViewPopulateTask    'Optional

        If TaskHistoryGrid.Rows > TaskHistoryGrid.FixedRows And TaskHistoryGrid.Row >= TaskHistoryGrid.FixedRows Then
            _isRootNode = TaskHistoryGrid.IsSubtotal(TaskHistoryIndex)
            _taskName = TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 5)

            'Optional attribute
            _taskType = CType(CInt(TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 6)), TaskType)
        End If
    End Sub

#End Region

#Region " ITaskHistory Members "

    Public ReadOnly Property ActivityLogPath() As String Implements ITaskHistory.ActivityLogPath
        Get
            Return _activityLogPath
        End Get
    End Property

    Public ReadOnly Property EndTime() As String Implements ITaskHistory.EndTime
        Get
            Return _endTime
        End Get
    End Property

    Public ReadOnly Property ElapsedTime() As String Implements ITaskHistory.ElapsedTime
        Get
            Return _elapsedTime
        End Get
    End Property

    Public ReadOnly Property Remarks() As String Implements ITaskHistory.Remarks
        Get
            Return _remarks
        End Get
    End Property

    Public ReadOnly Property StartTime() As String Implements ITaskHistory.StartTime
        Get
            Return _startTime
        End Get
    End Property

    ''' <summary>
    ''' Setting this updates the field first and then writes the flag to the TaskHistory row matched
    ''' by task name and start time. Database errors are only logged, so the in-memory flag can
    ''' differ from the stored one.
    ''' </summary>
    Public Property Unread() As Boolean Implements ITaskHistory.Unread
        Get
            Return _unread
        End Get
        Set(ByVal Value As Boolean)
            Dim settingsConnection As AdoConnection
            Dim updateSql As String
            _unread = Value

            Try
                settingsConnection = New AdoConnection("XPlicaGlobalSettings.mdb")
                If settingsConnection.Open Then
                    ' StartTime is the grid text of column 1, passed through FormatDate to sit
                    ' inside the # date delimiters; CStr turns the Boolean into True or False in
                    ' the SQL.
                    updateSql = "UPDATE TaskHistory SET [Unread] = " & CStr(_unread) & _
                        " WHERE [Task Name] = " & Quotes(TaskName) & _
                        " AND [Start Time] LIKE #" & FormatDate(StartTime) & "#"
                    settingsConnection.Execute(updateSql)
                End If
            Catch connectionException As AdoConnectionException
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "ITaskHistory - Unread", connectionException.Message)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "ITaskHistory - Unread", ex.Message)
            Finally
                ' The connection is closed only if it actually opened; the Finally runs on success
                ' and on logged errors alike.
                If Not (settingsConnection Is Nothing) Then
                    If settingsConnection.IsConnectionStateOpened Then
                        settingsConnection.Close()
                    End If
                    settingsConnection = Nothing
                End If
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Clears the run fields, then fills them from row TaskHistoryIndex when that row is a run; a
    ''' node row only sets _isRootNode. Bold on columns 1–4 is how the grid marks an unread run, so
    ''' the Cell query reads it back as the flag. The log path comes from RowData, where
    ''' LoadTaskHistory stored it.
    ''' </summary>
    Private Sub RetrieveTaskHistoryAttributes()
        _startTime = ""
        _endTime = ""
        _remarks = ""
        _activityLogPath = ""
        _unread = True

        If TaskHistoryGrid.Rows > TaskHistoryGrid.FixedRows And TaskHistoryIndex >= TaskHistoryGrid.FixedRows Then
            If TaskHistoryGrid.IsSubtotal(TaskHistoryIndex) Then
                _isRootNode = True
            Else
                _isRootNode = False
                _startTime = TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 1)
                _endTime = TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 2)
                _elapsedTime = TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 3)
                _remarks = TaskHistoryGrid.TextMatrix(TaskHistoryIndex, 4)
                _activityLogPath = CStr(TaskHistoryGrid.RowData(TaskHistoryIndex))
                _unread = CBool(TaskHistoryGrid.Cell(CellPropertySettings.flexcpFontBold, TaskHistoryIndex, 1, TaskHistoryIndex, 4))
            End If
        End If
    End Sub

#End Region

#Region " ITaskActivity Members "

    ''' <summary>
    ''' Next moves up the grid toward newer runs. Row 1 is always the first task node and row 2 its
    ''' first run, so moving up is allowed only from row 3 or lower; for example, from index 3
    ''' DoNext lands on row 2.
    ''' </summary>
    Public Function CanMoveNext() As Boolean Implements ITaskActivityController.CanMoveNext
        Return TaskHistoryIndex > 2
    End Function

    ''' <summary>
    ''' Previous moves down toward older runs. With one header row the last body row index is
    ''' TaskHistoryCount, so with a count of 5 moving down stops at index 5.
    ''' </summary>
    Public Function CanMovePrevious() As Boolean Implements ITaskActivityController.CanMovePrevious
        Return TaskHistoryCount > TaskHistoryIndex
    End Function

    ''' <summary>
    ''' Steps TaskHistoryIndex up, repeating while it lands on a task node, then refreshes both
    ''' attribute sets. If the new row's task type differs from the old one, the open log viewer
    ''' gets the matching viewer. It returns whether the last step stayed inside the grid.
    ''' </summary>
    Public Function DoNext() As Boolean Implements ITaskActivityController.DoNext
        Dim taskHistoryNavigated As Boolean
        Dim previousTaskType As TaskType

        If CanMoveNext() Then
            previousTaskType = TaskType

            'Skip data item which is root node
            Do
                TaskHistoryIndex -= 1
                taskHistoryNavigated = NavigateTaskHistory()
            Loop While _isRootNode And taskHistoryNavigated

            RetrieveTaskAttributes()    'Task attributes
            RetrieveTaskHistoryAttributes() 'Task history attributes

            'Change in task type, change the activity viewer
            If previousTaskType <> TaskType Then
                Select Case TaskType
                    Case TaskType.FileSystem
                        logViewer.ActivityViewer = TaskActivityViewerForFileSystem
                    Case TaskType.SharePoint
                        logViewer.ActivityViewer = TaskActivityViewerForSharePoint
                End Select
            End If

            Return taskHistoryNavigated
        End If

        Return False
    End Function

    ''' <summary>
    ''' Works like DoNext but moves down the grid, with the same node skipping, attribute refresh
    ''' and viewer switch.
    ''' </summary>
    Public Function DoPrevious() As Boolean Implements ITaskActivityController.DoPrevious
        Dim taskHistoryNavigated As Boolean
        Dim previousTaskType As TaskType

        If CanMovePrevious() Then
            previousTaskType = TaskType

            'Skip data item which is root node
            Do
                TaskHistoryIndex += 1
                taskHistoryNavigated = NavigateTaskHistory()
            Loop While _isRootNode And taskHistoryNavigated

            RetrieveTaskAttributes()    'Task attributes
            RetrieveTaskHistoryAttributes() 'Task history attributes

            'Change in task type, change the activity viewer
            If previousTaskType <> TaskType Then
                Select Case TaskType
                    Case TaskType.FileSystem
                        logViewer.ActivityViewer = TaskActivityViewerForFileSystem
                    Case TaskType.SharePoint
                        logViewer.ActivityViewer = TaskActivityViewerForSharePoint
                End Select
            End If

            Return taskHistoryNavigated
        End If

        Return False
    End Function

    ''' <summary>
    ''' Acts only when the task is tracked, still has unread runs, and the current run is unread.
    ''' Assigning Unread writes to the database; the copied count is then lowered and stored back,
    ''' the row is unbolded, and the node caption and bold are rebuilt. For example, a node showing
    ''' (3 items, 1 unread) becomes (3 items) and loses its bold.
    ''' </summary>
    Public Sub SetFlagAsRead() Implements ITaskActivityController.SetFlagAsRead
        Dim historyItem As TaskHistoryItem

        If (TaskHistoryItems.ContainsKey(TaskName)) Then
            historyItem = CType(TaskHistoryItems.Item(TaskName), TaskHistoryItem)
            If (historyItem.TaskHistoryUnreadCount > 0 And Unread = True) Then
                Unread = False
                historyItem.TaskHistoryUnreadCount -= 1
                TaskHistoryItems.Item(TaskName) = historyItem
                TaskHistoryGrid.Cell(CellPropertySettings.flexcpFontBold, TaskHistoryIndex, 1, TaskHistoryIndex, 4) = False
                InvalidateTask(TaskHistoryGrid.GetNode(TaskHistoryIndex), historyItem.TaskHistoryCount, historyItem.TaskHistoryUnreadCount)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the task is not in TaskHistoryItems no Return runs, so the property yields the Integer
    ''' default of 0.
    ''' </summary>
    Public ReadOnly Property UnreadItemCount() As Integer Implements ITaskActivityController.UnreadItemCount
        Get
            If (TaskHistoryItems.ContainsKey(TaskName)) Then
                Return CType(TaskHistoryItems.Item(TaskName), TaskHistoryItem).TaskHistoryUnreadCount
            End If
        End Get
    End Property

    ''' <summary>
    ''' Accepts an index from 1 to Rows-1, reloads the run attributes, selects the row, and scrolls
    ''' it to the top only if it is off screen. For an index outside that range it changes nothing
    ''' and returns False, which ends the skip loops in DoNext and DoPrevious.
    ''' </summary>
    Private Function NavigateTaskHistory() As Boolean
        Dim taskHistoryIntegrityMaintained As Boolean = False

        If TaskHistoryGrid.Rows > 1 And TaskHistoryIndex > 0 And TaskHistoryIndex < TaskHistoryGrid.Rows Then
            RetrieveTaskHistoryAttributes()
            TaskHistoryGrid.Row = TaskHistoryIndex
            If Not TaskHistoryGrid.RowIsVisible(TaskHistoryIndex) Then
                TaskHistoryGrid.TopRow = TaskHistoryIndex
            End If
            taskHistoryIntegrityMaintained = True
        End If

        Return taskHistoryIntegrityMaintained
    End Function

#End Region

    ''' <summary>
    ''' Becomes True once any removal has opened its records and is never set back to False in this
    ''' class.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            Return _isDirty
        End Get
    End Property

#Region " Grid Events "

    ''' <summary>
    ''' Opens the log only for a left-button double-click on the selected row, and this handler
    ''' leaves task node rows alone.
    ''' </summary>
    Private Sub TaskHistoryGrid_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskHistoryGrid.DblClick
        If bLeftButtonUsed And TaskHistoryGrid.MouseRow = TaskHistoryGrid.Row Then
            If Not TaskHistoryGrid.IsSubtotal(TaskHistoryGrid.Row) Then
                LoadTaskActivityLog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps _isRootNode in step with the selected row so View Activity Log is disabled on task
    ''' nodes; the header row is ignored.
    ''' </summary>
    Private Sub TaskHistoryGrid_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskHistoryGrid.SelChange
        Dim row As Integer

        row = TaskHistoryGrid.Row
        If row >= TaskHistoryGrid.FixedRows Then
            _isRootNode = TaskHistoryGrid.IsSubtotal(row)
            InvalidateActionBar()
        End If
    End Sub


    Private Sub TaskHistoryGrid_MouseUpEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseUpEvent) Handles TaskHistoryGrid.MouseUpEvent
        ' Button value 1 is the left button; the flag is read by the following DblClick.
        bLeftButtonUsed = (e.button = 1)
    End Sub

    Private Sub TaskHistoryGrid_KeyDownEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_KeyDownEvent) Handles TaskHistoryGrid.KeyDownEvent
        ' Enter without Shift opens the log; LoadTaskActivityLog refuses node rows because their
        ' View Activity Log button is disabled.
        If (e.keyCode = Keys.Return And e.shift = 0) Then
            LoadTaskActivityLog()
        End If
    End Sub

#End Region

#Region " Event Handlers "

    Private Sub TaskStatusTools_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TaskStatusTools.ButtonClick
        ' Toolbar buttons carry their action name in Tag, using the same strings that OnAction
        ' matches, such as Go or Remove All.
        OnAction(CStr(e.Button.Tag))
    End Sub

    Private Sub chkExpandAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExpandAll.CheckedChanged
        ' Outline(-1) expands every node; Outline(1) folds the grid back to outline level 1.
        If chkExpandAll.Checked Then
            TaskHistoryGrid.Outline(-1)
        Else
            TaskHistoryGrid.Outline(1)
        End If
    End Sub

    Private Sub txtNumberOfDays_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumberOfDays.KeyPress
        ' Drops any key that is neither a digit nor a control key such as Backspace; pasted text
        ' can still get in, so ValidateTaskHistoryDays parses it again.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtNumberOfDays_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNumberOfDays.TextChanged
        ' Re-evaluates the buttons so Go is enabled only while the box holds non-blank text.
        InvalidateActionBar()
    End Sub

#End Region

#Region " Process Status Handlers "

    ''' <summary>
    ''' Runs the work named in StartProcess; the names must match the strings that OnActivated and
    ''' OnAction pass. _cancelLoad is cleared, and cancelling stays blocked until each worker
    ''' reaches its record loop and allows it.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        _cancelLoad = False
        processStatusUpdater.CanCancel = False

        Select Case e.ProcessName
            Case "Load Task History"
                LoadTaskHistory()

            Case "Remove Task History"
                ' Remove Task History is started only for a task node, so the node's hidden name
                ' column gives the task whose runs are removed.
                TaskHistoryIndex = TaskHistoryGrid.Row
                RetrieveTaskAttributes()
                RemoveTaskHistory(TaskName)

            Case "Remove All Task History"
                RemoveTaskHistory("", True)
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Only raises the flag; the running loop checks it between records and ends, keeping the
        ' rows already loaded or removed.
        _cancelLoad = True
        e.Cancel = False
    End Sub

#End Region

    ''' <summary>
    ''' The Static flag makes the history load on the first activation only, not each time the form
    ''' regains focus. Refresh and Select paint and focus the form before the load starts, and the
    ''' base handler runs in Finally so activation completes even if the load throws.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Static firstActivation As Boolean = False
        Try
            If Not firstActivation Then
                firstActivation = True
                Refresh()
                [Select]()
                processStatusUpdater.StartProcess(Me, "Load Task History", Nothing)
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "OnActivated", ex.Message)
        Finally
            MyBase.OnActivated(e)
        End Try
    End Sub


    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' With neither Control nor Shift held, Alt+G, Alt+A, Alt+R and Alt+L map to the
            ' toolbar actions and plain F5 reloads; any other combination goes straight to the
            ' base handler.
            If (Not e.Control And Not e.Shift) Then
                If e.Alt Then
                    Select Case (e.KeyCode)
                        Case Keys.G
                            OnAction("Go")
                        Case Keys.A
                            OnAction("View Activity Log")
                        Case Keys.R
                            OnAction("Remove")
                        Case Keys.L
                            OnAction("Remove All")
                    End Select
                Else
                    Select Case (e.KeyCode)
                        Case Keys.F5
                            OnAction("Refresh")
                    End Select
                End If
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "OnKeyDown", ex.Message)
        Finally
            MyBase.OnKeyDown(e)
        End Try
    End Sub

#Region " Implementation "

    ''' <summary>
    ''' Builds a 7-column grid: column 0 holds the node caption, 1–4 hold start, end, elapsed and
    ''' remarks, and hidden 5 and 6 hold the task name and numeric task type on every row.
    ''' </summary>
    Private Sub Initialize()

        'Task history grid initialization
        TaskHistoryGrid.Rows = 0
        TaskHistoryGrid.FixedCols = 0
        TaskHistoryGrid.Cols = 7

        TaskHistoryGrid.GridLines = GridStyleSettings.flexGridFlatVert
        TaskHistoryGrid.MergeCells = MergeSettings.flexMergeNever
        TaskHistoryGrid.OutlineBar = OutlineBarSettings.flexOutlineBarSymbolsLeaf
        ' The later MergeCells assignment is the one in effect; spill lets a node caption in
        ' column 0 flow into the empty cells beside it.
        TaskHistoryGrid.MergeCells = MergeSettings.flexMergeSpill
        TaskHistoryGrid.BackColor = SystemColors.Window
        TaskHistoryGrid.BackColorAlternate = Color.WhiteSmoke

        TaskHistoryGrid.AddItem("Task Name" & ControlChars.Tab & "Start Time" & ControlChars.Tab & "End Time" & ControlChars.Tab & "Elapsed Time" & ControlChars.Tab & "Remarks")
        ' The header is added as an ordinary row and then fixed, so body rows start at index 1.
        TaskHistoryGrid.FixedRows = 1

        TaskHistoryGrid.ColHidden(5) = True
        TaskHistoryGrid.ColHidden(6) = True

        ' Focus, key, expand and resize handling come from the shared Grid helpers, alongside this
        ' form's own handlers.
        AddHandler TaskHistoryGrid.Enter, AddressOf Grid.OnGridGotFocus
        AddHandler TaskHistoryGrid.Leave, AddressOf Grid.OnGridLostFocus
        AddHandler TaskHistoryGrid.KeyDownEvent, AddressOf Grid.OnGridKeyDown
        AddHandler TaskHistoryGrid.DblClick, AddressOf Grid.OnGridRowExpanded
        AddHandler TaskHistoryGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database: for each row of Tasks it filters the dated TaskHistory
    ''' recordset to that task, adds a node if the task has runs, then adds one row per run. Runs
    ''' outside the TaskHistoryDays window, or whose Unlock is not TRUE, are never shown. Errors are
    ''' logged, and the Finally still closes the recordsets, lays out the grid and refreshes the
    ''' buttons.
    ''' </summary>
    Private Sub LoadTaskHistory()
        'Repository Tables
        Dim settingsConnection As AdoConnection
        Dim taskFinder, taskHistoryFinder As AdoRecordset

        Dim historyCount As Integer
        Dim historyTaskName As String
        Dim historyTaskType As TaskType
        Dim unreadCount As Integer
        Dim fromDate As DateTime

        'Grid datasource & DataItem
        Dim historyStartTime As Date
        Dim historyEndTime As Date
        Dim historyUnread As Boolean
        Dim historyElapsedTime As TimeSpan
        Dim index As Integer
        Dim dataItem As New StringBuilder()

        Try
            'Prepare process
            processStatusUpdater.OnProcessStatusUpdate("Preparing...")

            'Set the minimum dates for history items
            fromDate = Today.AddDays(-TaskHistoryDays)

            settingsConnection = New AdoConnection("XPlicaGlobalSettings.mdb")
            If settingsConnection.Open() Then
                taskFinder = New AdoRecordset(settingsConnection)
                taskHistoryFinder = New AdoRecordset(settingsConnection)

                If taskFinder.Open("SELECT * FROM Tasks") Then
                    ' The date goes in as MM-dd-yyyy between # signs, the Access date literal
                    ' form, so rows starting on or after that midnight are kept; DESC order puts
                    ' each task's newest run first.
                    If taskHistoryFinder.Open("SELECT * FROM TaskHistory WHERE [Unlock] = TRUE AND [Start Time] >= #" & Format(fromDate, "MM-dd-yyyy") & "# ORDER BY [Start Time] DESC") Then
                        TaskHistoryIndex = 0
                        ' This starts at 0; each task node and run row added below adds one, so
                        ' it ends as the count of grid body rows.
                        TaskHistoryCount = 0

                        'Initialize progress bar 
                        processIndex = 0
                        ' The progress total is the whole dated recordset, counted before any
                        ' per-task filter.
                        processCount = taskHistoryFinder.RecordCount

                        TaskHistoryItems.Clear()
                        ' Cutting Rows back to FixedRows keeps only the header row.
                        TaskHistoryGrid.Rows = TaskHistoryGrid.FixedRows

                        'Process start
                        processStatusUpdater.OnProcessStatusUpdate("Loading task history...")

                        Grid.OnBeginGridLoad(TaskHistoryGrid)
                        ' Cancelling is allowed only once the grid is cleared and loading has
                        ' begun.
                        processStatusUpdater.CanCancel = True
                        While Not _cancelLoad And Not taskFinder.EOF
                            historyTaskName = CStr(taskFinder.Fields("Task Name"))
                            historyTaskType = CType(CInt(taskFinder.Fields("Task Type")), TaskType)

                            ' The same recordset is filtered twice per task: first to count unread
                            ' runs, then to all of the task's runs, which the inner loop walks.
                            taskHistoryFinder.Filter = "[Task Name] = " & Quotes(historyTaskName) & " AND [Unread] = true"
                            unreadCount = taskHistoryFinder.RecordCount

                            taskHistoryFinder.Filter = "[Task Name] = " & Quotes(historyTaskName)
                            historyCount = taskHistoryFinder.RecordCount
                            'Skip list item if task histories not available
                            If historyCount > 0 Then
                                'Add subtotaled item
                                Grid.AddSubtotaledItem(TaskHistoryGrid, historyTaskName & " (" & CStr(historyCount) & IIf(historyCount = 1, " item", " items") & _
                                    IIf(unreadCount > 0, ", " & CStr(unreadCount) & " unread", "") & ")", (unreadCount > 0), False)

                                ' Hashtable.Add throws on a task name already present; the outer
                                ' Catch would log it and end the load with the rows added so far.
                                TaskHistoryItems.Add(historyTaskName, New TaskHistoryItem(historyCount, unreadCount))

                                'Add task type as user data
                                TaskHistoryGrid.TextMatrix(TaskHistoryGrid.Rows - 1, 5) = historyTaskName
                                ' The node row carries the hidden name and type too, so
                                ' RetrieveTaskAttributes works on nodes and runs alike.
                                TaskHistoryGrid.TextMatrix(TaskHistoryGrid.Rows - 1, 6) = CStr(historyTaskType)

                                TaskHistoryCount += 1
                            End If

                            While Not _cancelLoad And Not taskHistoryFinder.EOF
                                historyStartTime = CDate(taskHistoryFinder.Fields("Start Time"))
                                historyEndTime = CDate(taskHistoryFinder.Fields("End Time"))
                                historyUnread = CBool(taskHistoryFinder.Fields("Unread"))

                                historyElapsedTime = historyEndTime.Subtract(historyStartTime)

                                ' The leading Tab leaves column 0 blank on run rows; the task name
                                ' shows only on its node.
                                dataItem.Append(ControlChars.Tab)
                                dataItem.Append(historyStartTime)
                                dataItem.Append(ControlChars.Tab)
                                dataItem.Append(historyEndTime)
                                dataItem.Append(ControlChars.Tab)
                                ' Elapsed time shows total hours, so a run of 1 day, 2 hours, 3
                                ' minutes and 4 seconds appears as 26:03:04.
                                dataItem.Append(String.Format("{0:00}:{1:00}:{2:00}", historyElapsedTime.Days * 24 + historyElapsedTime.Hours, historyElapsedTime.Minutes, historyElapsedTime.Seconds))
                                dataItem.Append(ControlChars.Tab)
                                dataItem.Append(taskHistoryFinder.Fields("Remarks"))

                                'Additional fields
                                dataItem.Append(ControlChars.Tab)
                                dataItem.Append(historyTaskName)   'Task name for identification
                                dataItem.Append(ControlChars.Tab)
                                dataItem.Append(CInt(historyTaskType))

                                dataItem.Append(ControlChars.Tab)

                                'Add data item to grid
                                TaskHistoryGrid.AddItem(dataItem.ToString)
                                index = TaskHistoryGrid.Rows - 1
                                TaskHistoryCount += 1
                                If historyUnread Then
                                    'Indicates unread item 
                                    TaskHistoryGrid.Cell(CellPropertySettings.flexcpFontBold, index, 1, index, 4) = True
                                End If
                                ' RowData keeps the activity log path, which is read back as
                                ' ActivityLogPath.
                                TaskHistoryGrid.RowData(index) = taskHistoryFinder.Fields("Activity Log Path")
                                ' Empties the builder so the next run starts a fresh row.
                                dataItem.Remove(0, dataItem.Length)

                                'Process progress from 1 - 100%
                                processIndex += 1
                                ' With 40 runs in the window, the bar shows 25 after the 10th run.
                                ' The division happens only inside this loop, so an empty
                                ' recordset never divides by zero.
                                processStatusUpdater.OnProcessStatusUpdate("Loading task history...", CType(processIndex / processCount * 100, Integer))

                                taskHistoryFinder.MoveNext()
                            End While

                            taskFinder.MoveNext()
                        End While
                    End If
                End If

                'Process completed succesfully
                If Not _cancelLoad And TaskHistoryGrid.Rows = TaskHistoryGrid.FixedRows Then
                    ' The placeholder row is not counted in TaskHistoryCount, so
                    ' InvalidateActionBar keeps View, Remove and Remove All disabled.
                    TaskHistoryGrid.AddItem("No task histories available")
                End If
            End If
        Catch connectionException As AdoConnectionException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "LoadTaskHistory", connectionException.Message)
        Catch recordsetException As AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "LoadTaskHistory", recordsetException.Message)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "LoadTaskHistory", ex.Message)
        Finally
            If Not (taskHistoryFinder Is Nothing) Then
                If taskHistoryFinder.IsRecordsetStateOpened Then
                    taskHistoryFinder.Close()
                End If
                taskHistoryFinder = Nothing
            End If

            If Not (taskFinder Is Nothing) Then
                If taskFinder.IsRecordsetStateOpened Then
                    taskFinder.Close()
                End If
                taskFinder = Nothing
            End If

            If Not (settingsConnection Is Nothing) Then
                If settingsConnection.IsConnectionStateOpened Then
                    settingsConnection.Close()
                End If
                settingsConnection = Nothing
            End If

            Grid.ResizeContentGrid(TaskHistoryGrid)
            TaskHistoryGrid.AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth
            ' Widths are fitted for the start, end and elapsed columns, then row heights are
            ' fitted across all columns.
            TaskHistoryGrid.AutoSize(1, 3)
            TaskHistoryGrid.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
            TaskHistoryGrid.AutoSize(0, TaskHistoryGrid.Cols - 1)

            'Set focus to the first task node
            If (TaskHistoryGrid.Rows > 1) Then
                ' Selects and scrolls to row 1, which is the first task node or the placeholder.
                TaskHistoryGrid.Row = 1
                TaskHistoryGrid.TopRow = 1
            End If

            ' Re-applies the expand-all choice to the newly added rows.
            If chkExpandAll.Checked Then
                TaskHistoryGrid.Outline(-1)
            Else
                TaskHistoryGrid.Outline(1)
            End If

            TaskHistoryGrid.Redraw = RedrawSettings.flexRDDirect
            InvalidateActionBar()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes runs inside the current date window, for one task or for all, by deleting each run's
    ''' log folder and then its TaskHistory row; a run counts as removed only when both succeed. The
    ''' grid is then brought in line: reloaded if any run was kept, cleared for remove-all, or cut
    ''' by the task node otherwise.
    ''' </summary>
    Private Sub RemoveTaskHistory(ByVal historyTaskName As String, Optional ByVal bRemoveAll As Boolean = False)

        'Repository Tables
        Dim settingsConnection As AdoConnection
        Dim taskHistoryFinder As AdoRecordset
        Dim historyStartTime As DateTime
        Dim removeDate As DateTime
        Dim totalRowCount As Integer
        Dim currentProcessCount As Integer
        Dim removedCount As Integer
        Dim activeSql As String
        Dim parentRowIndex As Integer

        Try

            'Prepare process
            processStatusUpdater.OnProcessStatusUpdate("Preparing to remove...")
            removeDate = Today.AddDays(-TaskHistoryDays)
            ' Drawing is suspended during removal and restored in Finally.
            TaskHistoryGrid.Redraw = RedrawSettings.flexRDNone
            settingsConnection = New AdoConnection("XPlicaGlobalSettings.mdb")
            If settingsConnection.Open() Then
                taskHistoryFinder = New AdoRecordset(settingsConnection)

                'Identify deletable item
                If bRemoveAll Then
                    activeSql = "SELECT * FROM TaskHistory WHERE [Unlock] = TRUE AND [Start Time] >= #" & Format(removeDate, "MM-dd-yyyy") & "# ORDER BY [Start Time] DESC"
                Else
                    'Remove current row
                    parentRowIndex = TaskHistoryGrid.Row
                    ' Uses the same window and Unlock rule as LoadTaskHistory, so only runs shown
                    ' in the grid are removed.
                    activeSql = "SELECT * FROM TaskHistory WHERE [Unlock] = TRUE AND [Start Time] >= #" & Format(removeDate, "MM-dd-yyyy") & "# AND [Task Name] = " & Quotes(historyTaskName) & " ORDER BY [Start Time] DESC"
                End If

                If taskHistoryFinder.Open(activeSql) Then

                    'Initialize progress bar 
                    currentProcessCount = 0
                    totalRowCount = taskHistoryFinder.RecordCount
                    ' IsDirty becomes True as soon as the records open, even if no run is then
                    ' deleted.
                    _isDirty = True

                    'Process remove
                    processStatusUpdater.CanCancel = True
                    While Not _cancelLoad And Not taskHistoryFinder.EOF
                        ' historyTaskName is overwritten from each record; for a single task every
                        ' record has the same name, which the later Remove of the Hashtable entry
                        ' uses.
                        historyTaskName = CStr(taskHistoryFinder.Fields("Task Name"))
                        historyStartTime = CDate(taskHistoryFinder.Fields("Start Time"))

                        If DeleteTaskHistoryFolder(CStr(taskHistoryFinder.Fields("Activity Log Path")), False) Then
                            If DeleteTaskHistory(historyTaskName, historyStartTime, settingsConnection) Then
                                removedCount += 1
                            End If
                        End If

                        currentProcessCount += 1
                        ' Removing 4 runs reports 25, 50, 75 and 100.
                        processStatusUpdater.OnProcessStatusUpdate("Removing...", CType(currentProcessCount / totalRowCount * 100, Integer))

                        taskHistoryFinder.MoveNext()
                    End While

                    ' A cancel, a failed folder delete or a failed row delete leaves removedCount
                    ' short, and the grid is then rebuilt from the table; _cancelLoad is cleared
                    ' so the reload is not cut off at once.
                    If removedCount < totalRowCount Then
                        ' Some runs were kept, so the list is loaded again from the table.
                        _cancelLoad = False
                        LoadTaskHistory()
                    ElseIf bRemoveAll Then
                        ' Only the header row stays, and no placeholder row is added here.
                        TaskHistoryGrid.Rows = 1
                        TaskHistoryIndex = 0
                        TaskHistoryCount = 0
                        TaskHistoryItems.Clear()
                    Else
                        'Remove single item
                        TaskHistoryGrid.GetNode(parentRowIndex).RemoveNode()

                        ' Subtracts the task's runs plus its node row, so 3 runs take 4 off the
                        ' count. With no matching records, 0 < 0 is false, so only the node is
                        ' removed.
                        TaskHistoryCount -= totalRowCount + 1
                        TaskHistoryItems.Remove(historyTaskName)
                    End If
                End If
            End If
        Catch connectionException As AdoConnectionException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "RemoveTaskHistory", historyTaskName, bRemoveAll, connectionException.Message)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "RemoveTaskHistory", historyTaskName, bRemoveAll, ex.Message)
        Finally
            'Dispose repository tables
            If Not (taskHistoryFinder Is Nothing) Then
                If taskHistoryFinder.IsRecordsetStateOpened Then
                    taskHistoryFinder.Close()
                End If
                taskHistoryFinder = Nothing
            End If

            If Not (settingsConnection Is Nothing) Then
                If settingsConnection.IsConnectionStateOpened Then
                    settingsConnection.Close()
                End If
                settingsConnection = Nothing
            End If
            TaskHistoryGrid.Redraw = RedrawSettings.flexRDDirect
        End Try
    End Sub

    ''' <summary>
    ''' Removes the run on the selected row straight away, deleting its log folder and its
    ''' TaskHistory row, then adjusts the grid and counts in place instead of reloading. If the task
    ''' has no runs left, its node is removed too.
    ''' </summary>
    Private Sub RemoveTaskHistory()
        Dim historyItem As TaskHistoryItem
        Dim gridNode As VSFlex7U.VSFlexNode
        Dim settingsConnection As AdoConnection

        ' A body row must be selected and Remove enabled; an empty TaskName afterwards means no
        ' task row was found.
        If TaskHistoryGrid.Rows > 1 And TaskHistoryGrid.Row > 0 And btnRemove.Enabled Then
            TaskHistoryIndex = TaskHistoryGrid.Row
            RetrieveTaskAttributes()    'Task attributes
            If TaskName.Length > 0 Then
                RetrieveTaskHistoryAttributes() 'Task history attributes

                'Obtain connection and remove selected item
                settingsConnection = New AdoConnection("XPlicaGlobalSettings.mdb")

                Try
                    If settingsConnection.Open Then
                        _isDirty = True
                        If DeleteTaskHistoryFolder(ActivityLogPath, True) Then
                            If DeleteTaskHistory(TaskName, StartTime, settingsConnection) Then
                                ' The node is fetched before RemoveItem shifts the later rows up
                                ' by one.
                                gridNode = TaskHistoryGrid.GetNode(TaskHistoryIndex)
                                historyItem = CType(TaskHistoryItems.Item(TaskName), TaskHistoryItem)

                                TaskHistoryGrid.RemoveItem(TaskHistoryIndex)
                                TaskHistoryCount -= 1

                                historyItem.TaskHistoryCount -= 1
                                ' Unread still holds the removed row's flag, read by
                                ' RetrieveTaskHistoryAttributes before removal.
                                If Unread Then
                                    historyItem.TaskHistoryUnreadCount -= 1
                                End If

                                TaskHistoryItems.Item(TaskName) = historyItem

                                If historyItem.TaskHistoryCount > 0 Then
                                    InvalidateTask(gridNode, historyItem.TaskHistoryCount, historyItem.TaskHistoryUnreadCount)
                                Else
                                    ' For a task with one run, the run row and then the node go,
                                    ' so TaskHistoryCount drops by 2 in total.
                                    gridNode.RemoveNode()
                                    TaskHistoryItems.Remove(TaskName)
                                    TaskHistoryCount -= 1
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryViewer", "RemoveTaskHistory", ex.Message)
                Finally
                    If Not (settingsConnection Is Nothing) Then
                        If settingsConnection.IsConnectionStateOpened Then
                            settingsConnection.Close()
                        End If
                        settingsConnection = Nothing
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the activity log dialog modally for the selected run. Both type-specific viewers are
    ''' made anew so DoNext and DoPrevious can switch between them; a task type other than
    ''' FileSystem or SharePoint leaves the active viewer Nothing. NavigateTaskHistory fills the run
    ''' attributes before the dialog gets this form, and logViewer is cleared after the dialog
    ''' closes.
    ''' </summary>
    Private Sub LoadTaskActivityLog()
        Dim activeTaskActivityViewer As ITaskActivityViewer

        'Disable loading of task activity log if no valid rows
        If TaskHistoryGrid.Rows > 1 And TaskHistoryGrid.Row > 0 And btnViewActivityLog.Enabled Then
            TaskHistoryIndex = TaskHistoryGrid.Row
            RetrieveTaskAttributes()    'Task attributes
            If TaskName.Length > 0 Then
                Cursor.Current = Cursors.WaitCursor
                TaskManagerBase.OnProcessStatusUpdate("Loading activity log viewer...")
                TaskActivityViewerForFileSystem = New Pelvera.XPlica.FileSystem.LibraryExportWizard.TaskActivityViewer
                TaskActivityViewerForSharePoint = New Pelvera.XPlica.SharePoint.LibraryExportWizard.TaskActivityViewer
                Select Case TaskType
                    Case TaskType.FileSystem
                        activeTaskActivityViewer = TaskActivityViewerForFileSystem
                    Case TaskType.SharePoint
                        activeTaskActivityViewer = TaskActivityViewerForSharePoint
                End Select

                'Retrieve task history attributes
                NavigateTaskHistory()
                Cursor.Current = Cursors.Default
                TaskManagerBase.OnProcessStatusUpdate("")

                logViewer = New ActivityLogViewer(Me, activeTaskActivityViewer)
                ' ShowDialog blocks until the dialog closes, so the dispose and clearing below run
                ' only afterward.
                logViewer.ShowDialog(Me)
                logViewer.Dispose()
                activeTaskActivityViewer = Nothing
                logViewer = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Single dispatcher for toolbar buttons and keyboard shortcuts, keyed by the same action
    ''' names.
    ''' </summary>
    Private Sub OnAction(ByVal ActionTag As String)
        Select Case ActionTag
            Case "Go"
                ' Go parses the day count first; a bad value keeps the old TaskHistoryDays and
                ' skips the reload.
                If btnGo.Enabled AndAlso ValidateTaskHistoryDays() Then
                    processStatusUpdater.StartProcess(Me, "Load Task History", Nothing)
                End If

            Case "Refresh"
                ' Refresh reloads with the current TaskHistoryDays and does not read the text box.
                processStatusUpdater.StartProcess(Me, "Load Task History", Nothing)

            Case "View Activity Log"
                LoadTaskActivityLog()

            Case "Remove"
                If btnRemove.Enabled Then
                    If MessageBox.Show("Are you sure you want to delete this instance?", "Delete Task History Instance", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' For a task node, all of its dated runs are removed through the process
                        ' updater; a run row is removed at once.
                        If _isRootNode Then
                            processStatusUpdater.StartProcess(Me, "Remove Task History", Nothing)
                        Else
                            RemoveTaskHistory()
                        End If

                        'Retrieve task and task history attributes
                        TaskHistoryIndex = TaskHistoryGrid.Row
                        ' Re-reads the attributes of whichever row is now selected, since the
                        ' removal changed the rows.
                        RetrieveTaskAttributes()
                        InvalidateActionBar()
                    End If
                End If

            Case "Remove All"
                If btnRemoveAll.Enabled Then
                    If MessageBox.Show("Are you sure you want to delete all instances?", "Delete All Task History Instance", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        processStatusUpdater.StartProcess(Me, "Remove All Task History", Nothing)
                        TaskHistoryIndex = TaskHistoryGrid.Row
                        RetrieveTaskAttributes()
                        InvalidateActionBar()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds a node caption in the format LoadTaskHistory uses, such as Sync (2 items, 1
    ''' unread), and bolds columns 0–4 of the node row only while unread runs remain. It uses the
    ''' current TaskName, so callers must have loaded the matching task first; a Nothing node is
    ''' ignored.
    ''' </summary>
    Private Sub InvalidateTask(ByVal taskItem As VSFlex7U.VSFlexNode, ByVal taskHistoryItemCount As Integer, ByVal unreadTaskHistoryItemCount As Integer)
        If Not (taskItem Is Nothing) Then
            taskItem.Text = TaskName & " (" & CStr(taskHistoryItemCount) & IIf(taskHistoryItemCount = 1, " item", " items") & _
                IIf(unreadTaskHistoryItemCount > 0, ", " & CStr(unreadTaskHistoryItemCount) & " unread", "") & ")"
            TaskHistoryGrid.Cell(CellPropertySettings.flexcpFontBold, taskItem.Row, 0, taskItem.Row, 4) = _
                unreadTaskHistoryItemCount > 0
        End If
    End Sub

    Private Sub InvalidateActionBar()
        Dim hasHistories As Boolean

        ' The buttons follow TaskHistoryCount, so a list showing only the placeholder disables
        ' View, Remove and Remove All; View is also off on task nodes.
        hasHistories = TaskHistoryCount > 0
        btnGo.Enabled = txtNumberOfDays.Text.Trim.Length > 0
        btnViewActivityLog.Enabled = hasHistories And Not _isRootNode
        btnRemove.Enabled = hasHistories
        btnRemoveAll.Enabled = hasHistories
    End Sub

    ''' <summary>
    ''' Parses the box with Convert.ToInt32; blank text or text too large, such as 99999999999,
    ''' throws, shows a message and leaves TaskHistoryDays unchanged. A value of 0 is accepted and
    ''' keeps only runs from today. The box is refocused with its text selected in every case.
    ''' </summary>
    Private Function ValidateTaskHistoryDays() As Boolean
        Dim validDays As Boolean = False

        Try
            TaskHistoryDays = System.Convert.ToInt32(txtNumberOfDays.Text)
            validDays = True
        Catch ex As Exception
            MessageBox.Show("Specify valid number of days", "Load Task History Instance", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            txtNumberOfDays.Focus()
            txtNumberOfDays.SelectAll()
        End Try

        Return validDays
    End Function

#End Region

End Class
End Namespace
