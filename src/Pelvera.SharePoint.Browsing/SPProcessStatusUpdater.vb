''' <summary>
''' Runs a caller's work behind a modal status dialog. StartProcess builds a new
''' SPProcessStatusDialog around one event source and shows it. The dialog raises ProcessStart on a
''' worker thread, and this class re-raises it, so handlers do their work off the UI thread. That
''' work reports through OnProcessStatusUpdate, which reaches the dialog via the event source.
''' StartProcess returns once the dialog closes.
''' </summary>
Public Class SPProcessStatusUpdater

#Region " Constructor "

    Public Sub New(Optional ByVal supportsCancel As Boolean = False)
        ' Created once per updater and shared by every dialog, so a text-only update in a new run
        ' still shows the last valid percentage.
        Me.eventSource = New SPProcessStatusUpdateEventSource()
        Me._supportsCancel = supportsCancel
    End Sub

#End Region

#Region " Variables and Properties "

    Private WithEvents processStatusDialog As SPProcessStatusDialog
    Private eventSource As SPProcessStatusUpdateEventSource
    Private _supportsCancel As Boolean

#End Region

#Region " Functions "

    Public Overloads Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)

        Me.processStatusDialog = New SPProcessStatusDialog(Me.eventSource, Me._supportsCancel)
        ' Blocks until the dialog closes; only during this call do CanCancel, ShowProgressBar and
        ' UpdaterUI see a dialog.
        Me.processStatusDialog.StartProcess(parent, processName, processStartInfo)

        ' Disposing the process status dialog
        Me.processStatusDialog = Nothing
    End Sub

#End Region

#Region " OnProcessStatusUpdate Overload Functions "

    Public Sub OnProcessStatusUpdate(ByVal statusText As String)
        Me.eventSource.OnProcessStatusUpdate(statusText)
    End Sub

    ''' <summary>
    ''' Percentages outside 0 to 100 are ignored, and the event source resends the previous value
    ''' instead; for example, 40 followed by 150 shows 40.
    ''' </summary>
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
        Me.eventSource.OnProcessStatusUpdate(statusText, percentageCompleted)
    End Sub

#End Region

#Region " Properties "

    Private Sub processStatusDialog_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusDialog.ProcessStart
        RaiseEvent ProcessStart(sender, e)
    End Sub

    Private Sub processStatusDialog_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusDialog.ProcessCancel
        RaiseEvent ProcessCancel(sender, e)
    End Sub

    Public Event ProcessStart As SPProcessStatusDialog.ProcessStartEventHandler
    Public Event ProcessCancel As SPProcessStatusDialog.ProcessCancelEventHandler

    Public ReadOnly Property UpdaterUI() As Form
        Get
            Return Me.processStatusDialog
        End Get
    End Property

    Public WriteOnly Property CanCancel() As Boolean
        Set(ByVal value As Boolean)
            If Not processStatusDialog Is Nothing Then
                processStatusDialog.CanCancel() = value
            End If
        End Set
    End Property

    Public WriteOnly Property ShowProgressBar() As Boolean
        Set(ByVal value As Boolean)
            If Not processStatusDialog Is Nothing Then
                processStatusDialog.ShowProgressBar = value
            End If
        End Set
    End Property

#End Region


End Class
