' Collects and checks an export destination folder in a modal form. The path is typed or picked in
' a folder browser, and it is always read back trimmed. OK closes the form with DialogResult.OK
' only when the path is absolute and already normalized. An ApplyOptionDialog passed in through
' the IAppliable property is loaded when it is assigned and shown by the Apply To button, so it
' must be set before that button is clicked.
Imports Pelvera.XPlica.FileSystem
Namespace Dialogs

Public Class DestinationEntryDialog
    Implements IAppliable

    Private _applyToDialog As ApplyOptionDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        TaskManagerBase.OnProcessStatusUpdate("Testing")
    End Sub

    Public Property DestinationPath() As String
        Get
            Return txtDestinationPath.Text.Trim
        End Get
        Set(ByVal Value As String)
            txtDestinationPath.Text = Value
        End Set
    End Property

    Public WriteOnly Property ApplyToDialog() As ApplyOptionDialog Implements IAppliable.ApplyToDialog
        Set(ByVal Value As ApplyOptionDialog)
            _applyToDialog = Value
            ' Every assignment reloads the list of the dialog being passed in.
            _applyToDialog.LoadList()
        End Set
    End Property

    Public WriteOnly Property ShowParentFolderOption() As Boolean
        Set(ByVal Value As Boolean)
            ' The checkbox is cleared on every assignment, so a hidden option can never stay
            ' checked.
            chkCreateParentFolder.Checked = False
            chkCreateParentFolder.Visible = Value
        End Set
    End Property

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click


        ' A nonzero length converts to True, and the browser starts at the typed folder only if
        ' that folder exists.
        If txtDestinationPath.Text.Length Then
            If IO.Directory.Exists(txtDestinationPath.Text) Then
                Me.BrowserDialog.SelectedPath = Me.DestinationPath
            End If
        End If

        If Me.BrowserDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.DestinationPath = Me.BrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click
        ' The field stays Nothing until ApplyToDialog is set, so clicking this button earlier
        ' raises a NullReferenceException.
        _applyToDialog.ShowDialog()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click


        Dim proceed As Boolean = False
        If Me.DestinationPath.Trim.Length = 0 Then
            MessageBox.Show("Enter export path", "Destination Path", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            GoTo retLabel
        End If

        Try
            Dim validPath As String
            validPath = IO.Path.GetFullPath(Me.DestinationPath)
            ' GetFullPath expands relative input, so "exports" becomes the current directory plus
            ' "\exports" and fails this case-insensitive match.
            If String.Compare(Me.DestinationPath, validPath, True) = 0 Then
                proceed = True
            Else
                MessageBox.Show("Invalid path", "Destination path", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            ' A malformed path, for example one with illegal characters, makes GetFullPath throw,
            ' and its message is shown.
            MessageBox.Show(ex.Message, "Destination Path", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

retLabel:
        ' Setting DialogResult closes the modal form; otherwise the form stays open with focus
        ' back in the text box.
        If proceed Then
            Me.DialogResult = DialogResult.OK
        Else
            txtDestinationPath.Select()
        End If
    End Sub
End Class

End Namespace
