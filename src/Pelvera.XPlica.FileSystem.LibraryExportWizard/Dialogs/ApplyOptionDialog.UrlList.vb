Namespace Dialogs
Partial Public Class ApplyOptionDialog

    ''' <summary>
    ''' Lists, unchecked, the entries the setting of SourceEntry can be applied to: the other
    ''' libraries for a library entry, the other items otherwise. The previous choice is
    ''' forgotten. SourceEntry and Model must be set first.
    ''' </summary>
    Private Sub LoadUrlList()
        Dim urls As ICollection
        Dim ownUrl As String

        _selectedUrls.Clear()
        IsCheckedByUser = False
        Try
            Me.ContentView.BeginUpdate()
            Me.ContentView.Items.Clear()
            If Not _model Is Nothing Then
                If IsLibraryUrl Then
                    urls = _model.ExportSourceLists.Keys
                    ownUrl = _sourceEntry.ListUrl
                Else
                    urls = _model.ExportSourceItems.Keys
                    ownUrl = _sourceEntry.SourceUrl
                End If
                For Each url As String In urls
                    If String.Compare(url, ownUrl, True) <> 0 Then
                        Me.ContentView.Items.Add(url)
                    End If
                Next
            End If
            Me.colHeader.Width = Me.ContentView.ClientSize.Width
            Me.ContentView.EndUpdate()
            Me.chkSelectAll.Checked = False
            Me.chkSelectAll.Enabled = Me.ContentView.Items.Count > 0
            Me.cmdOK.Enabled = False
        Finally
            IsCheckedByUser = True
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the checked URLs as SelectedUrls; the button's DialogResult closes the dialog.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        _selectedUrls.Clear()
        For Each item As System.Windows.Forms.ListViewItem In Me.ContentView.CheckedItems
            _selectedUrls.Add(item.Text)
        Next
    End Sub

    ''' <summary>
    ''' Checks or unchecks every URL; OK is enabled while any is checked.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        IsCheckedByUser = False
        Try
            For Each item As System.Windows.Forms.ListViewItem In Me.ContentView.Items
                item.Checked = Me.chkSelectAll.Checked
            Next
            Me.cmdOK.Enabled = Me.chkSelectAll.Checked AndAlso Me.ContentView.Items.Count > 0
        Finally
            IsCheckedByUser = True
        End Try
    End Sub

End Class
End Namespace
