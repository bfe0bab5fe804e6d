' Shows one task's activity in a dialog: header fields come from the activity controller, and each
' activity page the viewer supplies becomes a tab that is only loaded when it is selected. A page
' load runs through the process status updater: StartProcess raises ProcessStart, whose handler
' initializes and loads that page by name, and keeps the name so a cancel request can be passed
' back to the viewer. Tabs are built on the first activation of the form. Next and Previous move
' the controller, refresh the header and mark every tab unloaded so only the selected one reloads.
' A flag keeps tab rebuilding from triggering loads, and the expand-all checkbox only affects grid
' pages once it has been used.
Imports VSFlex7U
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica

Namespace Dialogs
''' <summary>
''' Provides an interface for viewing task activity details such as Task-Level Summary, Errors and Detailed Activity Log.
''' </summary>
Public Class ActivityLogViewer
    Inherits Form

    ''' <summary>
    ''' The viewer is cast to TaskActivityViewerBase, so any ITaskActivityViewer passed here must
    ''' derive from it. The updater field initializer runs after MyBase.New, so it already exists
    ''' when it is handed to the viewer.
    ''' </summary>
    Public Sub New(ByVal activityController As ITaskActivityController, ByVal activityViewer As ITaskActivityViewer)
        MyBase.New()

        InitializeComponent()
        _activityController = activityController
        _activityViewer = activityViewer
        CType(_activityViewer, TaskActivityViewerBase).SetProcessStatusUpdater(processStatusUpdater)
    End Sub

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive ProcessStart and ProcessCancel from this
    ''' updater.
    ''' </summary>
    Private WithEvents processStatusUpdater As New SPProcessStatusUpdater(True)

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Me.Refresh()

        processStatusUpdater.CanCancel = False

        ' The name must equal the one passed to StartProcess in LoadSelectedTaskActivityPage; any
        ' other process name is ignored.
        Select Case e.ProcessName
            Case "Load Task Activity Page"
                LoadTaskActivityPage(CType(e.ProcessStartInfo, ActivityPageView))

        End Select


    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' The viewer decides whether cancelling is allowed for the page that was started most
        ' recently.
        e.Cancel = _activityViewer.CancelLoad(_pageViewName)
    End Sub

    Private totalProcessCount, startProcessIndex As Integer

    Private _activityController As ITaskActivityController
    Private _pageViewName As String

    ''' <summary>
    ''' Stays False until the checkbox is first changed, so ExpandAll leaves grids as loaded until
    ''' the user has touched the option.
    ''' </summary>
    Private _expandAllOptionUsed As Boolean = False

    Private _activityViewer As ITaskActivityViewer

    ''' <summary>
    ''' Sets the task activity viewer.
    ''' </summary>
    ''' <value>
    ''' The <see cref="ITaskActivityViewer"/> object.
    ''' </value>
    Public WriteOnly Property ActivityViewer() As ITaskActivityViewer
        Set(ByVal Value As ITaskActivityViewer)
            _activityViewer = Value
            CType(_activityViewer, TaskActivityViewerBase).SetProcessStatusUpdater(processStatusUpdater)
            ' Before the first activation, OnActivated builds the tabs instead; this only rebuilds
            ' them and does not load the selected page.
            If isActivated Then
                LoadTaskActivityPages()
                Me.Refresh()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the banner text.
    ''' </summary>
    ''' <value>
    ''' The banner text.
    ''' </value>
    Public Property BannerText() As String
        Get
            Return BannerLabel.Text
        End Get

        Set(ByVal Value As String)
            BannerLabel.Text = Value
            BannerLabel.Refresh()
        End Set

    End Property

    ''' <summary>
    ''' Guards OnActivated so the task and its pages are loaded only once per form.
    ''' </summary>
    Private isActivated As Boolean = False

    ' Workaround for ShowDialog execution sequence
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)

        ' Load the task activity only the first time the form is activated
        If isActivated = True Then Return

        ' Set before the base call and the loads, so an Activated event raised again while they
        ' run returns at the guard.
        isActivated = True
        MyBase.OnActivated(e)
        Me.Refresh()
        ' Header fields and the viewer's TaskName and ActivityLogPath are set before the pages are
        ' built and loaded.
        LoadTaskActivity()
        Me.Select()

        If Not _activityViewer Is Nothing Then
            LoadTaskActivityPages()
            Me.Refresh()

            LoadSelectedTaskActivityPage()
        End If


    End Sub

    ''' <summary>
    ''' Loads the selected tab only if its page is not yet marked loaded, so switching back to a
    ''' loaded tab costs nothing; after Next, every page is unloaded and the first visit to each tab
    ''' loads it again.
    ''' </summary>
    Private Sub LoadSelectedTaskActivityPage()

        If TaskActivityPageContainer.TabPages.Count > 0 Then
            Dim selectedTabPage As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
            If Not selectedTabPage Is Nothing Then
                ' Each tab holds exactly one control, the ActivityPageView added in
                ' LoadTaskActivityPages.
                Dim pageView As ActivityPageView = CType(selectedTabPage.Controls(0), ActivityPageView)
                Me.Refresh()
                If pageView.IsLoaded = False Then
                    processStatusUpdater.CanCancel = False
                    processStatusUpdater.StartProcess(Me, "Load Task Activity Page", pageView)
                    selectedTabPage.ToolTipText = pageView.Description
                    pageView.IsLoaded = True
                End If

                ' Runs on every selection, so the current checkbox state is applied even to pages
                ' loaded earlier.
                ExpandAll(CType(pageView, ActivityGridPageView))
            End If
        End If

    End Sub


    ''' <summary>
    ''' Initialize must precede Load; the stored name is what ProcessCancel passes to CancelLoad.
    ''' </summary>
    Private Sub LoadTaskActivityPage(ByVal pageView As Pelvera.XPlica.ActivityPageView)

        _pageViewName = pageView.PageViewName

        _activityViewer.Initialize(pageView.PageViewName)

        _activityViewer.Load(pageView.PageViewName)

    End Sub

    Private Sub LoadTaskActivity()
        If Not _activityController Is Nothing Then
            txtTaskName.Text = _activityController.TaskName
            txtStartTime.Text = _activityController.StartTime
            txtEndTime.Text = _activityController.EndTime
            txtElapsedTime.Text = _activityController.ElapsedTime
            txtRemarks.Text = _activityController.Remarks
            cmdNext.Enabled = _activityController.CanMoveNext
            ' IIf evaluates both arguments and returns Object, hence the cast; an unavailable
            ' button is disabled and drawn flat.
            cmdNext.FlatStyle = CType(IIf(_activityController.CanMoveNext(), FlatStyle.Standard, FlatStyle.Flat), FlatStyle)
            cmdPrevious.Enabled = _activityController.CanMovePrevious
            cmdPrevious.FlatStyle = CType(IIf(_activityController.CanMovePrevious(), FlatStyle.Standard, FlatStyle.Flat), FlatStyle)

            _activityViewer.TaskName = _activityController.TaskName
            _activityViewer.ActivityLogPath = _activityController.ActivityLogPath

            ' Marked read only after its details have been shown.
            _activityController.SetFlagAsRead()
        End If
    End Sub

    ''' <summary>
    ''' True only while the tabs are rebuilt, so the SelectedIndexChanged handler does not start a
    ''' load for each tab added.
    ''' </summary>
    Private bSelectionByLoadTaskActivityPages As Boolean = False

    Private Sub LoadTaskActivityPages()
        bSelectionByLoadTaskActivityPages = True

        If Not _activityViewer Is Nothing AndAlso Not _activityController Is Nothing Then
            TaskActivityPageContainer.TabPages.Clear()
            _activityViewer.TaskName = _activityController.TaskName
            Dim viewTabPage As TabPage
            Dim pageView As ActivityPageView
            Dim pageEnumerator As IEnumerator = _activityViewer.TaskActivityPages.GetEnumerator()

            While pageEnumerator.MoveNext()
                ' Entries that are Nothing or not ActivityPageView are skipped; each remaining
                ' page becomes one tab captioned with its PageViewName.
                If Not pageEnumerator.Current Is Nothing AndAlso TypeOf pageEnumerator.Current Is Pelvera.XPlica.ActivityPageView Then
                    pageView = CType(pageEnumerator.Current, ActivityPageView)
                    pageView.Dock = System.Windows.Forms.DockStyle.Fill

                    viewTabPage = New TabPage(pageView.PageViewName)
                    viewTabPage.Controls.Add(pageView)


                    viewTabPage.ToolTipText = pageView.Description
                    TaskActivityPageContainer.TabPages.Add(viewTabPage)
                End If
            End While

            If TaskActivityPageContainer.TabPages.Count > 0 Then
                Me.TaskActivityPageContainer.TabPages.Item(0).Select()
            End If
        End If

        bSelectionByLoadTaskActivityPages = False
    End Sub

    ''' <summary>
    ''' Only clears IsLoaded on each page; data is reloaded later, one tab at a time, when a tab is
    ''' selected.
    ''' </summary>
    Private Sub ReloadTaskActivityPages()
        Dim viewTabPage As TabPage
        Dim pageView As ActivityPageView

        For Each viewTabPage In TaskActivityPageContainer.TabPages
            pageView = CType(viewTabPage.Controls(0), ActivityPageView)
            pageView.IsLoaded = False
        Next
    End Sub

    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        If bSelectionByLoadTaskActivityPages = False Then
            LoadSelectedTaskActivityPage()
        End If
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' The controller moves first so the header and page loads that follow read the new task.
        _activityController.DoNext()
        Cursor.Current = Cursors.WaitCursor
        LoadTaskActivity()
        ReloadTaskActivityPages()
        LoadSelectedTaskActivityPage()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        _activityController.DoPrevious()
        Cursor.Current = Cursors.WaitCursor
        LoadTaskActivity()
        ReloadTaskActivityPages()
        LoadSelectedTaskActivityPage()
        Cursor.Current = Cursors.Default
    End Sub

#Region " TaskActivity Grid Specific methods"

    Private Sub chkExpandAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExpandAll.CheckedChanged
        Dim selectedTabPage As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
        Dim pageView As ActivityPageView = Nothing

        If Not selectedTabPage Is Nothing Then
            pageView = CType(selectedTabPage.Controls(0), ActivityPageView)
            ' Once set, the flag stays True, so later tab selections also apply the checkbox
            ' state.
            _expandAllOptionUsed = True
            ExpandAll(CType(pageView, ActivityGridPageView))
        End If
    End Sub

    Private Sub ExpandAll(ByVal pageView As ActivityGridPageView)
        If _expandAllOptionUsed AndAlso Not pageView Is Nothing Then

            If TypeOf pageView Is ActivityGridPageView Then
                Dim contentGrid As AxVSFlex7U.AxVSFlexGrid = pageView.ContentGrid

                ' Redraw is turned off while Outline is called repeatedly and restored afterwards.
                contentGrid.Redraw = False

                If chkExpandAll.Checked = True Then
                    ' Checked passes -1 to Outline; unchecked calls Outline for each level from 10
                    ' down to 0.
                    contentGrid.Outline(CType(-1, Short))
                Else
                    For lCount As Integer = 10 To 0 Step -1
                        contentGrid.Outline(CType(lCount, Short))
                    Next
                End If
                contentGrid.Redraw = True
            End If

        End If
    End Sub
#End Region

End Class
End Namespace
