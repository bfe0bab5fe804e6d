' Runs a cleanup of task history rows in the XPlicaGlobalSettings database on a background thread,
' keeping either the newest unlocked runs per task, the unlocked runs newer than a number of days,
' or both. Clicking cleanup validates the inputs into the RetainRecordCount and RetainRecordDate
' fields, disables the controls and starts CleanupTaskHistory, which walks every task and calls
' ClearTaskHistory once per checked option. Progress goes out through ProcessStatusUpdate, which
' the form also handles itself and marshals onto the UI thread to update the label and progress
' bar. The worker's Finally re-enables the controls and restores the cursor through Invoke, and
' closing the form is refused while a run is in progress.
#Region " Imports "

Imports System.ComponentModel

Imports Pelvera.XPlica.Common
Imports Pelvera.Application.Text
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing

#End Region

Namespace Dialogs
Public Class TaskHistoryCleaner
    Inherits System.Windows.Forms.Form
    Implements IProcessStatusUpdatable

    ''' <summary>
    ''' Set once validation passes in cmdCleanup_Click and never cleared in this class, so IsDirty
    ''' stays True for the rest of the form's life after the first started cleanup.
    ''' </summary>
    Private _isDirty As Boolean = False
#Region " Public members "

    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) _
        Implements IProcessStatusUpdatable.ProcessStatusUpdate

    ''' <summary>
    ''' Returns True once a cleanup has been started
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get            
            Return _isDirty
        End Get
    End Property
#End Region

#Region " Methods "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Cached so the worker thread can re-enable the controls through Invoke; it fits
        ' InvalidateControls because that method takes a single Boolean.
        invalidateControlsCallBack = New BooleanCallback(AddressOf InvalidateControls)

        'Add any initialization after the InitializeComponent() call

    End Sub


    Private Sub TaskHistoryCleaner_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' InvalidateControls(False) disables cmdClose for the length of a run, so the form cannot
        ' close while the worker thread is still calling Invoke on it.
        e.Cancel = Not cmdClose.Enabled  
    End Sub

    Private Sub CleanupOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles chkRetainByRuns.CheckedChanged, chkRetainByDays.CheckedChanged
        InvalidateControls()
    End Sub

    

#Region " Controls related "

    Private Sub cmdCleanup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCleanup.Click
        Try
            Dim objThread As System.Threading.Thread
            ' Validation fills RetainRecordCount and RetainRecordDate, which the worker thread
            ' reads later, so it has to finish before the thread starts.
            If Not ValidateRetainRecords() Then
                Exit Sub
            End If

            _isDirty = True

            ' Disabling every input before the thread starts stops a second click from starting a
            ' parallel run.
            InvalidateControls(False)
            objThread = New System.Threading.Thread(AddressOf CleanupTaskHistory)
            objThread.Start()
        Catch objException As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "cmdCleanup_Click", objException.Message)
        End Try
    End Sub

    Private Sub RetainText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRetainByDays.KeyPress, txtRetainByRuns.KeyPress
        ' Only digits and control keys such as backspace get through; pasted text skips KeyPress,
        ' so ValidateRetainRecords still parses the value.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    Private Sub RetainText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRetainByDays.TextChanged, txtRetainByRuns.TextChanged
        InvalidateControls()
    End Sub

    Private Sub InvalidateControls(Optional ByVal bEnabled As Boolean = True)
        chkRetainByRuns.Enabled = bEnabled
        chkRetainByDays.Enabled = bEnabled

        txtRetainByRuns.Enabled = chkRetainByRuns.Checked And bEnabled
        txtRetainByDays.Enabled = chkRetainByDays.Checked And bEnabled

        lblRetainByRuns.Enabled = bEnabled
        lblRetainByDays.Enabled = bEnabled

        ' Cleanup is allowed only when at least one option is checked, every enabled box is
        ' non-blank, and the form is not running. Example: runs checked with "5" and days
        ' unchecked gives True And True And True And True. IIf evaluates both branches, which is
        ' harmless here because neither has side effects.
        cmdCleanup.Enabled = IIf(txtRetainByRuns.Enabled, txtRetainByRuns.Text.Trim.Length > 0, True) And _
                            IIf(txtRetainByDays.Enabled, txtRetainByDays.Text.Trim.Length > 0, True) And _
                            (chkRetainByRuns.Checked Or chkRetainByDays.Checked) And _
                            bEnabled

        cmdClose.Enabled = bEnabled
        CleanupProgress.Visible = Not bEnabled
    End Sub

#End Region

#Region " Start the cleanup process "


    ''' <summary>
    ''' Returns False at the first invalid field after showing a message. Focus and SelectAll sit in
    ''' Finally, so they run on success too, and the last checked field ends up focused.
    ''' </summary>
    Private Function ValidateRetainRecords() As Boolean
        Dim objException As System.Exception
        Dim bIsValid As Boolean = True

        If chkRetainByRuns.Checked Then
            Try
                RetainRecordCount = Convert.ToInt32(txtRetainByRuns.Text)
                ' A negative count is turned into a FormatException so it shares the message used
                ' for blank text (FormatException) and overflowing text (OverflowException).
                If RetainRecordCount < 0 Then Throw New System.FormatException()
            Catch objException
                MessageBox.Show("Specify valid number of runs", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bIsValid = False
            Finally
                txtRetainByRuns.Focus()
                txtRetainByRuns.SelectAll()
            End Try
        End If

        ' The days field is parsed only if the runs field passed, so at most one message box
        ' appears per click.
        If bIsValid And chkRetainByDays.Checked Then
            Dim dRetainFactor As Int32
            Try
                dRetainFactor = Convert.ToInt32(txtRetainByDays.Text)
                If dRetainFactor < 0 Then Throw New System.FormatException()
                ' The cutoff is midnight today minus N days: with N = 7 on the 10th, rows that
                ' started before midnight on the 3rd qualify.
                RetainRecordDate = DateTime.Today.AddDays(dRetainFactor * -1)
            Catch objException
                MessageBox.Show("Specify valid number of days", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                bIsValid = False
            Finally
                txtRetainByDays.Focus()
                txtRetainByDays.SelectAll()
            End Try
        End If

        Return bIsValid
    End Function


    ''' <summary>
    ''' Runs on the worker thread. It reads the checkbox states once at the start, so changes made
    ''' during the run have no effect on it.
    ''' </summary>
    Private Sub CleanupTaskHistory()
        Dim adoRecordset As AdoRecordset
        Dim adoCnGlobalSettings As AdoConnection
        Dim bRetainByRunCount As Boolean
        Dim bRetainByDays As Boolean
        Dim sTaskName As String
        Dim sQueryString As String

        Try

            bRetainByRunCount = chkRetainByRuns.Checked
            bRetainByDays = chkRetainByDays.Checked
            ' Cursor changes go through Invoke because this method is not on the UI thread.
            Me.Invoke(New BooleanCallback(AddressOf SetWaitCursor), New Object() {True})
            OnProcessStatusUpdate("Preparing to clean...", 0)
            'Connect to the xplicaglobalsettings
            adoCnGlobalSettings = New AdoConnection("XPlicaGlobalSettings.mdb")

            ' If the connection does not open or the Tasks table is missing, no task is processed,
            ' but Finally still reports completion and re-enables the form.
            If adoCnGlobalSettings.Open AndAlso _
                adoCnGlobalSettings.IsTableExists("Tasks") Then

                adoRecordset = New AdoRecordset(adoCnGlobalSettings)

                If adoRecordset.Open("SELECT * FROM Tasks") Then
                    Do While adoRecordset.EOF = False
                        sTaskName = CType(adoRecordset.Fields("Task Name"), String)
                        OnProcessStatusUpdate("Cleaning task history... - '" & sTaskName & "'", 0)

                        ' Only unlocked rows are selected, newest first. ClearTaskHistory skips
                        ' the first RetainRecordCount of them, so with 10 unlocked runs and a
                        ' count of 3, the 7 oldest are processed. Locked rows are neither
                        ' processed nor counted among the kept runs.
                        If bRetainByRunCount Then
                            sQueryString = "SELECT * FROM TaskHistory WHERE [Task Name] = " & _
                                Quotes(sTaskName) & " AND [Unlock] = TRUE ORDER BY [Start Time] DESC"
                            ClearTaskHistory(sTaskName, sQueryString, RetainRecordCount, adoCnGlobalSettings)
                        End If
                        ' This query already limits rows to those before the cutoff, so a skip
                        ' count of 0 processes every row it returns.
                        If bRetainByDays Then
                            sQueryString = "SELECT * FROM TaskHistory WHERE [Task Name] = " & _
                                Quotes(sTaskName) & " AND [Start Time] < #" & _
                                FormatDate(RetainRecordDate) & "# AND [Unlock] = TRUE"
                            ClearTaskHistory(sTaskName, sQueryString, 0, adoCnGlobalSettings)
                        End If

                        adoRecordset.MoveNext()
                    Loop
                End If

            End If
        Catch objAdoConnectionException As AdoConnectionException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "CleanupTaskHistory", objAdoConnectionException.Message)
        Catch objAdoRecordsetException As AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "CleanupTaskHistory", objAdoRecordsetException.Message)
        Catch objException As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "CleanupTaskHistory", objException.Message)

        Finally
            ' Each object is closed only if it actually opened. After that the status is reported,
            ' and the controls and cursor are restored on the UI thread even when an exception was
            ' logged.
            If adoRecordset Is Nothing = False AndAlso _
                adoRecordset.IsRecordsetStateOpened = True Then
                adoRecordset.Close()
                adoRecordset = Nothing
            End If

            If adoCnGlobalSettings Is Nothing = False AndAlso _
                adoCnGlobalSettings.IsConnectionStateOpened = True Then
                adoCnGlobalSettings.Close()
                adoCnGlobalSettings = Nothing
            End If

            OnProcessStatusUpdate("Completed.", 0)

            Me.Invoke(invalidateControlsCallBack, New Object() {True})
            Me.Invoke(New BooleanCallback(AddressOf SetWaitCursor), New Object() {False})
        End Try
    End Sub

    ''' <summary>
    ''' Opens queryString on the caller's connection, skips the first nMoveRecords rows, then for
    ''' each remaining row calls DeleteTaskHistoryFolder with the row's activity log path and, on
    ''' True, DeleteTaskHistory for its task and start time.
    ''' </summary>
    Private Sub ClearTaskHistory(ByVal taskName As String, ByVal queryString As String, _
                                    ByVal nMoveRecords As Integer, ByVal adoCnGlobalSettings As AdoConnection)
        Dim sActivityLogPath As String
        Dim adoRecordset As AdoRecordset
        Dim currentTaskHistory As Object
        Dim nRecordsProcessed As Integer
        Dim nMaximumRecords As Integer
        Dim dtStartTime As DateTime
        Try
            Try

                adoRecordset = New AdoRecordset(adoCnGlobalSettings)

                If adoRecordset.Open(queryString) Then

                    ' Move is called late-bound on the underlying recordset object. It is guarded
                    ' by EOF because an empty result has no current row to move from.
                    currentTaskHistory = adoRecordset.GetLateBindingObject
                    If adoRecordset.EOF = False Then
                        currentTaskHistory.Move(nMoveRecords)
                    End If

                    nRecordsProcessed = 0
                    ' The progress denominator is the total minus the skipped rows: 10 rows with 3
                    ' skipped gives 7, so each processed row adds about 14 percent.
                    nMaximumRecords = adoRecordset.RecordCount - nMoveRecords

                    Do While adoRecordset.EOF = False
                        dtStartTime = CType(adoRecordset.Fields("Start Time"), DateTime)
                        sActivityLogPath = CType(adoRecordset.Fields("Activity Log Path"), String)

                        ' The history row is handed on only when the folder call returns True, so
                        ' a row whose folder call fails stays in the table.
                        If DeleteTaskHistoryFolder(sActivityLogPath, False) Then
                            DeleteTaskHistory(taskName, dtStartTime, adoCnGlobalSettings)
                        End If

                        nRecordsProcessed = nRecordsProcessed + 1
                        ' CType rounds the Double, so 1 / 7 * 100 = 14.28 becomes 14 and the
                        ' seventh row gives 100.
                        OnProcessStatusUpdate("Cleaning task history... - '" & taskName & "'", CType((nRecordsProcessed / nMaximumRecords * 100), Int32))
                        adoRecordset.MoveNext()
                    Loop

                End If

            Catch objAdoConnectionException As AdoConnectionException
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "ClearTaskHistory", taskName, objAdoConnectionException.Message)
            Catch objAdoRecordsetException As AdoRecordsetException
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "ClearTaskHistory", taskName, objAdoRecordsetException.Message)
            Catch objException As System.Exception
                ' Errors are shown and logged but not rethrown, so CleanupTaskHistory moves on to
                ' the next option or task.
                MessageBox.Show(objException.Source & ControlChars.NewLine & objException.Message & ControlChars.NewLine & objException.StackTrace)
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskHistoryCleaner", "ClearTaskHistory", taskName, objException.Message)

            End Try
        Finally
            If adoRecordset Is Nothing = False AndAlso _
                adoRecordset.IsRecordsetStateOpened = True Then
                adoRecordset.Close()
                adoRecordset = Nothing
            End If
        End Try
    End Sub

#End Region

#End Region

#Region " Process update "

    ''' <summary>
    ''' The form subscribes to its own event through this WithEvents field, so every
    ''' OnProcessStatusUpdate call reaches updatableObject_ProcessStatusUpdate as well as any
    ''' outside subscriber.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusUpdatable = Me

    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements Pelvera.SharePoint.Browsing.IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements Pelvera.SharePoint.Browsing.IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, percentageCompleted))
    End Sub

    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        ' The event is raised on the worker thread, so the handler re-invokes itself on the UI
        ' thread and returns; Invoke blocks the worker until the controls are updated.
        If Me.InvokeRequired Then
            Me.Invoke(New IProcessStatusUpdatable.ProcessStatusUpdateEventHandler(AddressOf updatableObject_ProcessStatusUpdate), New Object() {sender, e})
            Exit Sub
        End If
        lblTaskName.Text = e.StatusText
        ' Refresh repaints the label at once instead of waiting for the message loop.
        lblTaskName.Refresh()
        ' Setting Value throws if the percentage is outside the bar's Minimum to Maximum range.
        CleanupProgress.Value = e.PercentageCompleted
    End Sub

    Private Sub SetWaitCursor(ByVal value As Boolean)
        If value Then
            Cursor = Cursors.WaitCursor
        Else
            Cursor = Cursors.Default
        End If
    End Sub

#End Region

#Region " Property "
    Private maxTaskHistoryCount As Integer = 7
    Private maxTaskHistoryDays As Integer = 7
    ''' <summary>
    ''' Written on the UI thread by ValidateRetainRecords before the worker starts, and only read by
    ''' the worker.
    ''' </summary>
    Private RetainRecordCount As Integer
    Private RetainRecordDate As Date
    Private invalidateControlsCallBack As BooleanCallback
    ''' <summary>
    ''' One Boolean signature serves both SetWaitCursor and InvalidateControls when they are called
    ''' through Control.Invoke.
    ''' </summary>
    Private Delegate Sub BooleanCallback(ByVal value As Boolean)

#End Region

End Class
End Namespace
