Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms


''' <summary>
''' Modal dialog that runs the ProcessStart handlers on a worker thread, which starts on first
''' activation. The dialog closes itself when the handlers return, and it refuses every other close
''' until CloseMe has run.
''' </summary>
Public Class SPProcessStatusDialog

#Region " Constructor "

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' supportsCancel only shows the cancel panel. The button stays disabled until CanCancel is set
    ''' to True.
    ''' </summary>
    Public Sub New(ByVal processStatusUpdatable As IProcessStatusUpdatable, Optional ByVal supportsCancel As Boolean = False)

        Me.New()
        Me.updatableObject = processStatusUpdatable

        Me.enableCancel = New EnableCancelButtonCallBack(AddressOf Me.EnableCancelButton)
        Me.visibleProgressBar = New VisibleProgressBarCallBack(AddressOf Me.VisibleStatusProgress)

        Me.CancelPanel.Visible = supportsCancel

        If supportsCancel Then
            StatusProgress.Dock = DockStyle.Top
        End If
    End Sub

#End Region

#Region " Variables and Properties "

    Private processName As String
    Private processStartInfo As Object
    Private previousStatusText As String

#End Region

#Region " Private Functions "

    Private WithEvents updatableObject As IProcessStatusUpdatable

    ''' <summary>
    ''' Goes through Invoke, so it may be set from the worker thread, but only once the window
    ''' handle exists.
    ''' </summary>
    Public WriteOnly Property ShowProgressBar() As Boolean
        Set(ByVal value As Boolean)
            Me.Invoke(Me.visibleProgressBar, New Object() {value})
        End Set
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean
        Get
            Return Me.CancelPanel.Visible
        End Get
    End Property

    Public WriteOnly Property CanCancel() As Boolean
        Set(ByVal value As Boolean)
            Me.Invoke(Me.enableCancel, New Object() {value})
        End Set
    End Property

    Public Property ProcessStatusUpdatable() As IProcessStatusUpdatable
        Get
            Return Me.updatableObject
        End Get

        Set(ByVal Value As IProcessStatusUpdatable)
            Me.updatableObject = Value
        End Set
    End Property

    ' Function which provides the status update process
    Private Sub StartProcessing()

        ' Added because of disposed object exception when ThreadAbort Exception happens.
        ' This alternative and short term solution is provided before identifying the clean solution 
        Dim threadAbortExceptionRaised As Boolean = False

        Try
            RaiseEvent ProcessStart(Me, New ProcessStartEventArgs(processName, Me.processStartInfo))

        Catch threadAbort As System.Threading.ThreadAbortException
            threadAbortExceptionRaised = True

            If Not Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter Is Nothing Then
                Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPProcessStatusDialog", "StartProcessing - ThreadAbortException", Me.processName, threadAbort.Message)
            End If
            'Silently catch and exit

        Catch exception As Exception

            If Not Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter Is Nothing Then
                Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPProcessStatusDialog", "StartProcessing", Me.processName, exception.Message)
            End If

        Finally
            If Not threadAbortExceptionRaised Then
                Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
            End If
        End Try

    End Sub

    ''' <summary>
    ''' The flag must be set before DialogResult, because setting DialogResult starts a close that
    ''' OnClosing would otherwise cancel.
    ''' </summary>
    Private Sub CloseMe(ByVal sender As Object, ByVal e As EventArgs)
        ' The updater outlives this dialog: its later processes must not reach a closed window.
        updatableObject = Nothing
        CanCloseUpdater = True
        DialogResult = DialogResult.OK
    End Sub

    Private Delegate Sub EnableCancelButtonCallBack(ByVal bEnabled As Boolean)
    Private Delegate Sub VisibleProgressBarCallBack(ByVal bVisible As Boolean)
    Private enableCancel As EnableCancelButtonCallBack
    Private visibleProgressBar As VisibleProgressBarCallBack

    ' Function which enables/disables the Cancel button
    Private Sub EnableCancelButton(ByVal bEnabled As Boolean)
        Me.cmdCancel.Enabled = bEnabled
    End Sub

    ' Function which shows/hide the statusbar
    Private Sub VisibleStatusProgress(ByVal bVisible As Boolean)
        Me.StatusProgress.Visible = bVisible
    End Sub

    ' The function invokes when the updatable object returns a status on the progress
    Private Sub updatableObject_ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Handles updatableObject.ProcessStatusUpdate
        ' Updates usually come from the worker thread; the label and the bar are changed on the
        ' dialog's own thread, as the cancel button and the bar's visibility already are.
        If Me.InvokeRequired Then
            Me.Invoke(New IProcessStatusUpdatable.ProcessStatusUpdateEventHandler(AddressOf updatableObject_ProcessStatusUpdate), New Object() {sender, e})
            Return
        End If
        ' The label is rewritten only when the text changes. The progress value is always applied;
        ' the event source keeps it within 0 to 100.
        If Not (previousStatusText = e.StatusText) Then
            Me.lblStatus.Text = e.StatusText
            previousStatusText = e.StatusText
        End If
        StatusProgress.Value = e.PercentageCompleted
    End Sub

    Private processThread As Thread

    ' Function invokes when the cancel button clicked
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

        ' The worker is suspended while the ProcessCancel handlers decide. It is resumed on both
        ' paths, and Resume has to come before Abort because aborting a suspended thread throws.
        If processThread.IsAlive Then
            processThread.Suspend()
            Dim cancelArgs As New ProcessCancelEventArgs(processName, False)

            RaiseEvent ProcessCancel(sender, cancelArgs)

            ' Handlers must set Cancel to True to stop the work; the default False lets it go on.
            If cancelArgs._cancel Then
                If processThread.IsAlive Then
                    processThread.Resume()
                    processThread.Abort()
                    ' Join waits until the worker has ended, so the dialog closes only after the
                    ' work has stopped.
                    processThread.Join()

                    Me.Invoke(Me.enableCancel, New Object() {False})
                    Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
                End If
            Else
                processThread.Resume()
            End If

        End If
    End Sub

    Public Overloads Sub StartProcess(ByVal parent As Object, ByVal processStartInfo As Object)
        Me.processName = ""
        Me.processStartInfo = processStartInfo
        ' ShowDialog blocks until CloseMe sets DialogResult.
        Me.ShowDialog(parent)
    End Sub

    Public Overloads Sub StartProcess(ByVal parent As Object, ByVal processName As String, ByVal processStartInfo As Object)
        Me.processName = processName
        Me.processStartInfo = processStartInfo
        Me.ShowDialog(parent)
    End Sub

#End Region

#Region " Events "

    Public Event ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs)

    Public Event ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs)

#End Region

#Region " Overrides Functions "

    Private CanCloseUpdater As Boolean = False

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)

        MyBase.OnActivated(e)
        Me.Refresh()
        Me.Select()

        ' A Static local keeps its value for the life of this dialog instance, so activating the
        ' dialog again never starts a second worker.
        Static alreadyActivated As Boolean = False
        If Not alreadyActivated Then
            alreadyActivated = True
            Dim threadStarted As Boolean = False
            processThread = New Thread(AddressOf Me.StartProcessing)

            Try
                processThread.Start()
                ' threadStarted becomes True only after Start returns. If Start throws, the Finally
                ' block closes the dialog so it does not stay open with no worker.
                threadStarted = True
            Finally
                If Not threadStarted Then
                    Me.Invoke(New EventHandler(AddressOf Me.CloseMe))
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' This blocks Alt+F4 and the cancel button's own Cancel result until CloseMe has set
    ''' CanCloseUpdater.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        e.Cancel = Not CanCloseUpdater

        MyBase.OnClosing(e)
    End Sub

#End Region

End Class
