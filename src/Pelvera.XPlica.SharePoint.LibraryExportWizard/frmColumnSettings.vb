' A dialog that edits the column export settings of the destination library picked in the parent
' page's current grid row. On first activation it loads the source library's custom columns into
' lvwColumns through a status updater, whose ProcessStart handler clears the list and fills it. It
' then restores the stored choice of no, all or selected columns, the five synchronise checkboxes
' and the user-name failure option. The handlers keep dependent controls enabled or disabled
' consistently and raise a change flag that callers read through HasDataChanged. ApplyToRows holds
' grid row numbers, which are edited in a second dialog.
#Region "Import Namespaces"

Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica.FileSystem
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica

#End Region

Public Class frmColumnSettings
    Inherits System.Windows.Forms.Form

#Region "  Public Variables  "
    Public parentPage As ColumnSettings
    ''' <summary>
    ''' Grid row numbers that the settings are to be applied to. It must be set before the Apply To
    ''' button is used, because its Count is read there, and it is replaced as a whole when that
    ''' dialog is confirmed.
    ''' </summary>
    Public ApplyToRows As Collection
#End Region

#Region "  Private Variables And Constants  "
    Private mcstrMessageBoxTitle As String = "Column settings"
    ''' <summary>
    ''' Activated fires each time the form regains focus, so this flag limits loading and restoring
    ''' to the first activation.
    ''' </summary>
    Private mblnIsActivated As Boolean
    ''' <summary>
    ''' Cleared while code sets check marks itself, so that loading or select-all does not switch
    ''' the option to Selected or count as a user edit.
    ''' </summary>
    Private mblnHandleColumnCheckEvent As Boolean
    ''' <summary>
    ''' Declared WithEvents so that its ProcessStart event reaches the handler that fills the column
    ''' list.
    ''' </summary>
    Private WithEvents mobjSPProcessStatusUpdater As SPProcessStatusUpdater
    ''' <summary>
    ''' Reset to False at the end of Activated, so restoring the stored values does not count as a
    ''' change.
    ''' </summary>
    Private mblnHasDataChanged As Boolean
#End Region

#Region "  Constructors  "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region "  Public Properties  "

    Public ReadOnly Property HasDataChanged() As Boolean
        Get
            Return mblnHasDataChanged
        End Get
    End Property

#End Region

#Region "  Control Event Handlers  "

    Private Sub frmColumnSettings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim objDestinationLib As DestinationLibrary
        Dim objColumn As Column
        Dim lvwItem As ListViewItem
        Dim bFound As Boolean
        Dim strNotFound As String = ""

        Try
            ' The form is selected and repainted before the early return, so it is drawn before
            ' the blocking load on the first activation.
            Me.Select()
            Me.Refresh()

            If mblnIsActivated = True Then
                Return
            End If
            mblnIsActivated = True

            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            mobjSPProcessStatusUpdater = New SPProcessStatusUpdater(False)

            'Load Columns
            mblnHandleColumnCheckEvent = False

            ' A placeholder item without a checkbox is shown while loading. The ProcessStart
            ' handler clears it before adding the real columns.
            lvwColumns.CheckBoxes = False
            lvwColumns.Items.Add("Loading column list...")

            ' The count check below expects the list to be filled by the time this call returns.
            ' If nothing was added, the list and the All and Selected options are disabled.
            mobjSPProcessStatusUpdater.StartProcess(Me, "LoadColumnList", Nothing)

            If lvwColumns.Items.Count = 0 Then
                lvwColumns.Items.Add("No columns found in library")
                lvwColumns.Enabled = False
                optColumnsAll.Enabled = False
                optColumnsSelected.Enabled = False
            Else
                lvwColumns.CheckBoxes = True
            End If

            ' Grid column 0 holds the source URL, which keys ExportSettings.Items, and column 1
            ' keys that source's DestinationLibraries.
            objDestinationLib = parentPage.ExportSettings.Items(parentPage.GrdDetails.TextMatrix(parentPage.GrdDetails.Row, 0)).DestinationLibraries(parentPage.GrdDetails.TextMatrix(parentPage.GrdDetails.Row, 1))
            ' None is the default and stays in force when CanExportColumns is False.
            optColumnsNone.Checked = True
            If (objDestinationLib.ColumnSetting.CanExportColumns = True) Then
                If objDestinationLib.ColumnSetting.IsExportAllColumns = True Then
                    optColumnsAll.Checked = True
                    DoSetAllColumnsSelected(True)
                Else
                    optColumnsSelected.Checked = True
                End If
            End If
            ' Each stored column is matched by InternalName against the Tag of each list item.
            ' Unmatched ones collect as "[A], [B], ", and Mid drops the trailing ", " to give
            ' "[A], [B]".
            If optColumnsSelected.Checked = True Then
                For Each objColumn In objDestinationLib.ColumnSetting.ColumnList
                    bFound = False
                    For Each lvwItem In lvwColumns.Items
                        If lvwItem.Tag = objColumn.InternalName Then
                            lvwItem.Checked = True
                            bFound = True
                            Exit For
                        End If
                    Next lvwItem
                    If bFound = False Then
                        strNotFound &= "[" & objColumn.DisplayName & "], "
                    End If
                Next
                If strNotFound <> "" Then
                    MessageBox.Show(Me, "The following columns selected for export are not found in the source library and hence they will be removed." & ControlChars.NewLine _
                       & ControlChars.NewLine & Mid(strNotFound, 1, Len(strNotFound) - 2), mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
            chkSynchronizeCreated.Checked = objDestinationLib.ColumnSetting.EnableSynchronizeCreatedDate
            chkSynchronizeModified.Checked = objDestinationLib.ColumnSetting.EnableSynchronizeLastModifiedDate
            chkSynchronizeCreatedBy.Checked = objDestinationLib.ColumnSetting.EnableSynchronizeCreatedBy
            chkSynchronizeModifiedBy.Checked = objDestinationLib.ColumnSetting.EnableSynchronizeLastModifiedBy
            chkSynchronizeComment.Checked = objDestinationLib.ColumnSetting.EnableSynchronizeComments
            ' There is no Case Else, so any other value leaves both failure options as the
            ' designer set them.
            Select Case objDestinationLib.ColumnSetting.UserNameFailureCase
                Case ColumnSetting.UserNameFailureCaseOption.DoNotExportFile
                    optDoNotExportFile.Checked = True
                Case ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
                    optCurrentlyLoggedOnUser.Checked = True
            End Select
            ' This runs after the checkboxes are restored, so the None state has the last word on
            ' what is enabled.
            InvalidateDateSettings()
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex)
        End Try
        ' This runs even after a logged error, so check handling and the cursor are always
        ' restored.
        mblnHasDataChanged = False
        mblnHandleColumnCheckEvent = True
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub optColumnsNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optColumnsNone.Click
        DoSetAllColumnsSelected(False)
    End Sub

    Private Sub optColumnsAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optColumnsAll.Click
        DoSetAllColumnsSelected(True)
    End Sub

    ''' <summary>
    ''' Choosing Selected keeps the current check marks and only repaints the info icon and
    ''' refreshes the enabled states.
    ''' </summary>
    Private Sub optColumnsSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optColumnsSelected.Click
        lblInfo.Refresh()
        mblnHasDataChanged = True
        InvalidateDateSettings()
    End Sub

    Private Sub lvwColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvwColumns.ItemCheck
        ' Programmatic checks are ignored. A user check moves the option to Selected.
        If mblnHandleColumnCheckEvent = False Then Exit Sub
        optColumnsSelected.Checked = True
        lblInfo.Refresh()
        mblnHasDataChanged = True
        InvalidateDateSettings()
    End Sub

    ''' <summary>
    ''' Offers grid rows 1 to Rows-1 as targets. Under the Selected option, only rows whose source
    ''' URL matches the current row are listed, because a named column list comes from that source
    ''' library. Rows already in ApplyToRows are pre-checked, and the current row is shown in bold.
    ''' </summary>
    Private Sub cmdApplyto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyto.Click
        Dim i As Integer
        Dim lvwItem As ListViewItem
        Dim frmDlgApplyTo As New frmApplyTo

        frmDlgApplyTo.lvwApplyTo.Items.Clear()
        For i = 1 To (parentPage.GrdDetails.Rows - 1)
            If optColumnsAll.Checked <> True AndAlso optColumnsNone.Checked <> True AndAlso parentPage.GrdDetails.TextMatrix(i, 0) <> parentPage.GrdDetails.TextMatrix(parentPage.GrdDetails.Row, 0) Then Continue For
            lvwItem = frmDlgApplyTo.lvwApplyTo.Items.Add("")
            lvwItem.SubItems.Add(parentPage.GrdDetails.TextMatrix(i, 0))
            lvwItem.SubItems.Add(parentPage.GrdDetails.TextMatrix(i, 1))
            lvwItem.Tag = i
        Next
        For i = 1 To ApplyToRows.Count
            For Each lvwItem In frmDlgApplyTo.lvwApplyTo.Items
                If lvwItem.Tag = ApplyToRows.Item(i) Then
                    lvwItem.Checked = True
                    If ApplyToRows.Item(i) = parentPage.GrdDetails.Row Then
                        lvwItem.Font = New Font(frmDlgApplyTo.lvwApplyTo.Font, FontStyle.Bold)
                    End If
                    Exit For
                End If
            Next
        Next
        ' On OK, only the checked rows are kept. Rows in ApplyToRows that were not offered in the
        ' list are dropped.
        If frmDlgApplyTo.ShowDialog = DialogResult.OK Then
            ApplyToRows = Nothing
            ApplyToRows = New Collection
            Dim lvwCheckedItem As ListViewItem
            For Each lvwCheckedItem In frmDlgApplyTo.lvwApplyTo.CheckedItems
                ApplyToRows.Add(lvwCheckedItem.Tag)
            Next
            mblnHasDataChanged = True
        End If
        frmDlgApplyTo.Dispose()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The dialog is blocked only when Selected has no checked columns and all five synchronise
        ' boxes are clear. None and All always pass.
        If (optColumnsSelected.Checked = True AndAlso lvwColumns.CheckedItems.Count = 0) And (chkSynchronizeCreated.Checked = False AndAlso chkSynchronizeCreatedBy.Checked = False AndAlso chkSynchronizeModified.Checked = False AndAlso chkSynchronizeModifiedBy.Checked = False AndAlso chkSynchronizeComment.Checked = False) Then
            MessageBox.Show(Me, "No columns selected for export." & ControlChars.NewLine & ControlChars.NewLine & "Select at least one column to export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Setting DialogResult closes a form shown with ShowDialog.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub lblInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblInfo.Click
        If optColumnsSelected.Checked = False Then Exit Sub
        MessageBox.Show(Me, "This will load only those destination libraries into which items from the currently selected source " & _
                          "library has been added.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The info icon is drawn only under the Selected option. The Refresh calls in the option
    ''' handlers trigger this repaint.
    ''' </summary>
    Private Sub lblInfo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblInfo.Paint
        If optColumnsSelected.Checked = False Then Exit Sub
        e.Graphics.DrawIcon(SystemIcons.Information, New Rectangle(2, 2, 16, 16))
    End Sub

    ''' <summary>
    ''' BeginUpdate and EndUpdate suppress redrawing while the placeholder is cleared and the
    ''' columns are added.
    ''' </summary>
    Private Sub mobjSPProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles mobjSPProcessStatusUpdater.ProcessStart
        lvwColumns.BeginUpdate()
        lvwColumns.Items.Clear()
        LoadColumnList()
        lvwColumns.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sets every check mark with the ItemCheck handler suppressed, so the chosen option is not
    ''' switched to Selected. It then marks the data as changed and refreshes the enabled states.
    ''' </summary>
    Private Sub DoSetAllColumnsSelected(ByVal Selected As Boolean)
        Dim lvwItem As ListViewItem
        mblnHandleColumnCheckEvent = False

        For Each lvwItem In lvwColumns.Items
            lvwItem.Checked = Selected
        Next

        lblInfo.Refresh()
        mblnHandleColumnCheckEvent = True
        mblnHasDataChanged = True
        InvalidateDateSettings()
    End Sub

    ''' <summary>
    ''' Opens the source library from grid column 0 and takes its list, closing the connection
    ''' before the fields are read. If the connection fails to open, nothing is added and Activated
    ''' reports that no columns were found. The status text is cleared even after an error.
    ''' </summary>
    Private Sub LoadColumnList()
        Dim objMetadataColumnList As MetadataColumnList
        Dim objColumnController As LibraryExportController
        Dim lvwItem As ListViewItem
        Dim objList As SPList
        Dim objMetadataColumn As MetadataColumn
        Try
            objColumnController = New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
            objColumnController.SourceUrl = Me.parentPage.GrdDetails.TextMatrix(Me.parentPage.GrdDetails.Row, 0)
            If objColumnController.OpenSourceConnection = True Then
                objMetadataColumnList = New MetadataColumnList(ErrorLogger.ActiveErrorLogWriter)
                objList = objColumnController.SourceList
                objColumnController.CloseSourceConnection()
                TaskManagerBase.OnProcessStatusUpdate("Loading custom columns from source library...")
                objMetadataColumnList.GenerateMetadataColumnList(MetadataColumnType.CustomColumns, objList.Fields)
                For Each objMetadataColumn In objMetadataColumnList
                    Select Case objMetadataColumn.ColumnType
                        ' Only these field types are offered. Other custom columns are skipped.
                        ' The Tag stores the InternalName that Activated matches against.
                        Case SPFieldType.[Integer], SPFieldType.Text, SPFieldType.Note, SPFieldType.DateTime, SPFieldType.Choice, SPFieldType.Lookup, _
             SPFieldType.[Boolean], SPFieldType.Number, SPFieldType.Currency, SPFieldType.URL, SPFieldType.MultiChoice, SPFieldType.User
                            lvwItem = lvwColumns.Items.Add(objMetadataColumn.DisplayName)
                            lvwItem.SubItems.Add(MetadataColumn.GetColumnTypeDescription(objMetadataColumn.ColumnType))
                            lvwItem.Tag = objMetadataColumn.InternalName
                    End Select
                Next
                objMetadataColumnList.Clear()
                objList = Nothing
            End If
            objMetadataColumnList = Nothing
        Catch excError As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
        TaskManagerBase.OnProcessStatusUpdate("")
    End Sub

    ''' <summary>
    ''' The synchronise boxes are enabled unless None is chosen. The user-name failure options also
    ''' need a Created By or Modified By box checked. For example, Selected with only Created By
    ''' checked enables them, while None disables them whatever is checked.
    ''' </summary>
    Private Sub InvalidateDateSettings()
        Dim bEnabled As Boolean
        bEnabled = Not optColumnsNone.Checked
        lblMoreInfo.Enabled = bEnabled
        chkSynchronizeCreated.Enabled = bEnabled
        chkSynchronizeModified.Enabled = bEnabled
        chkSynchronizeCreatedBy.Enabled = bEnabled
        chkSynchronizeModifiedBy.Enabled = bEnabled
        chkSynchronizeComment.Enabled = bEnabled
        InvalidateUserSettings(bEnabled And (chkSynchronizeCreatedBy.Checked Or chkSynchronizeModifiedBy.Checked))
    End Sub

    Private Sub InvalidateUserSettings(ByVal bEnabled As Boolean)
        lblMoreInfoIfUserNotExists.Enabled = bEnabled
        optDoNotExportFile.Enabled = bEnabled
        optCurrentlyLoggedOnUser.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Recomputes the user options from the checkboxes alone. Under None these boxes are disabled,
    ''' so only the restore in Activated changes them then, and InvalidateDateSettings runs after
    ''' that restore.
    ''' </summary>
    Private Sub RetainSettings_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSynchronizeModified.CheckedChanged, chkSynchronizeCreated.CheckedChanged, chkSynchronizeModifiedBy.CheckedChanged, chkSynchronizeCreatedBy.CheckedChanged, chkSynchronizeComment.CheckedChanged
        mblnHasDataChanged = True
        InvalidateUserSettings(chkSynchronizeCreatedBy.Checked Or chkSynchronizeModifiedBy.Checked)
    End Sub

    ''' <summary>
    ''' Either option changing counts as an edit. Activated resets the flag after restoring the
    ''' stored option.
    ''' </summary>
    Private Sub UserNameFailureCaseOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDoNotExportFile.CheckedChanged, optCurrentlyLoggedOnUser.CheckedChanged
        mblnHasDataChanged = True
    End Sub

#End Region

End Class
