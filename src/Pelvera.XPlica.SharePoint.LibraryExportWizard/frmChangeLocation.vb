''' <summary>
''' Picks the library or folder to which the items of one destination location are copied or
''' moved. The caller fills txtSourceLibrary and txtSelectedDestination, shows it with
''' frmAddItems as owner, and after OK reads NewLibraryURL, NewLocationPath and optMove.
''' </summary>
Public Class frmChangeLocation
    Inherits System.Windows.Forms.Form

    Private Const mcstrMessageBoxTitle As String = "Copy / Move"

    Public NewLibraryURL As String = ""
    Public NewLocationPath As String = ""

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim dlgBrowse As New Pelvera.SharePoint.Browsing.SPBrowserDialog
        dlgBrowse.BrowseFor = Pelvera.SharePoint.Browsing.SPTreeNodeType.Library Or Pelvera.SharePoint.Browsing.SPTreeNodeType.Folder
        dlgBrowse.BannerText = "Select the library or folder to which the items are copied or moved."
        If dlgBrowse.ShowDialog(Me) = DialogResult.OK Then
            txtNewDestination.Text = dlgBrowse.Url
        End If
        dlgBrowse.Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The owner's lookup splits the URL into library URL and location path, as its Add does.
        NewLibraryURL = ""
        NewLocationPath = ""
        Try
            If Trim(txtNewDestination.Text) <> "" Then
                CType(Me.Owner, frmAddItems).GetListForURL(Trim(txtNewDestination.Text), NewLibraryURL, NewLocationPath)
            End If
        Catch ex As Exception
            NewLibraryURL = ""
        End Try

        If NewLibraryURL = "" Then
            MessageBox.Show(Me, "No valid destination location specified." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a valid SharePoint library or folder URL.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNewDestination.Focus()
            Exit Sub
        End If
        ' A move onto the same location would remove the items just added.
        If LCase(NewLibraryURL & NewLocationPath) = LCase(txtSelectedDestination.Text) Then
            MessageBox.Show(Me, "The new destination is the selected destination." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a different library or folder.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNewDestination.Focus()
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
