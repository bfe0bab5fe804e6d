''' <summary>
''' Asks for the password of the account a scheduled task runs as, typed twice. It opens with the
''' password the settings hold (empty when they hold none or the "." that stands for a stored
''' password); DoDataExchange(False) writes the typed password back. The caller keeps
''' HasPasswordChanged.
''' </summary>
Public Class SchedulePasswordDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>What Password holds for a password the scheduler keeps and does not give back.</summary>
    Private Const StoredPassword As String = "."

    Private _settings As ScheduleTaskSettings

    Public Sub New(ByVal settings As ScheduleTaskSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If settings Is Nothing Then
            Throw New ArgumentNullException("settings")
        End If
        _settings = settings
        ' The callers drop the dialog without Dispose. Under Mono a form's finalizer detaches
        ' it from its owner and lays the owner out on the finalizer thread, where fonts may
        ' already be gone; ShowDialog has destroyed the window, so nothing is left to finalize.
        GC.SuppressFinalize(Me)
        ' The callers show the dialog without loading it first, so it loads itself here.
        DoDataExchange(True)
    End Sub

    ''' <summary>
    ''' True copies the settings' password into both boxes; False writes the password box into
    ''' the settings.
    ''' </summary>
    Public Sub DoDataExchange(ByVal toDialog As Boolean)
        If toDialog Then
            Dim password As String = _settings.Password
            If password Is Nothing OrElse password = StoredPassword Then
                password = String.Empty
            End If
            txtPassword.Text = password
            txtConfirmPassword.Text = password
        Else
            _settings.Password = txtPassword.Text
        End If
    End Sub

    ''' <summary>
    ''' Shows a warning over the dialog; the tests replace it.
    ''' </summary>
    Protected Overridable Sub ShowWarning(ByVal message As String)
        MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Mono leaves the closed message box owned by the dialog; detached here, its finalizer
        ' does not lay the dialog out on the finalizer thread.
        For Each ownedForm As Form In Me.OwnedForms
            ownedForm.Owner = Nothing
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The dialog closes with OK only when both boxes hold the same password.
        If txtPassword.Text <> txtConfirmPassword.Text Then
            ShowWarning("The passwords do not match. Type the same password in both boxes.")
            txtConfirmPassword.Text = String.Empty
            txtPassword.SelectAll()
            txtPassword.Select()
            Return
        End If
        ' Setting the result closes the modal dialog; the caller reads the controls after it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
