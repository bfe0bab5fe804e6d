' Lets the user choose, for each source and destination library pair in the wizard's grid, which
' columns are exported and how created and modified metadata is synchronized. Initialize fills
' GrdDetails from ExportSettings. ActionButton first checks that the selected row's source library
' can be reached. It then opens frmColumnSettings preset from that row's DestinationLibrary. On OK
' with changes, it writes the choices back to the library settings for every row in ApplyToRows
' and refreshes each row's summary text.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.SharePoint
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.XPlica.Utility
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.FileSystem.Exporting
Imports System.Reflection
Public Class ColumnSettings
    Inherits WizardPage

#Region "Constructor"

    Public Sub New(ByVal parent As Object)
        MyBase.New(parent)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Neither navigation direction is ever blocked, because this page has no required input.
    ''' </summary>
    Public Overrides Function CanMoveBack() As Boolean
        Return True
    End Function

    Public Overrides Function CanMoveNext() As Boolean
        Return True
    End Function

    Public Overrides Sub Initialize()
        ' Fewer than two rows means nothing exists past row 0, so the grid is rebuilt on the first
        ' visit or after HasDataChanged; otherwise earlier edits shown in the grid are kept.
        If GrdDetails.Rows < 2 Or HasDataChanged = True Then
            ExportManager.InitializeGrid(GrdDetails, False, True)
            ExportManager.FillData(ExportSettings, GrdDetails, "Column")
            If GrdDetails.Rows > 1 Then
                ' Selecting row 1 gives ActionButton a data row to act on instead of row 0.
                GrdDetails.Row = 1
            End If
        End If
    End Sub


#End Region

#Region "Private Methods"

    Private Function IsValidSource(ByVal SourceLibraryURL As String) As Boolean
        Try
            ' The controller exists only to test reachability: it opens and immediately closes the
            ' source connection, so any failure surfaces here before the dialog is shown.
            Dim lExportController As New LibraryExportController(Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter)
            lExportController.SourceUrl = SourceLibraryURL
            lExportController.OpenSourceConnection()
            lExportController.CloseSourceConnection()
        Catch loExp As Exception
            ' The failure is logged with the Err state, and the user is told which source library
            ' URL failed. The False result stops ActionButton from opening the dialog.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
            MessageBox.Show(Me, Common.Product.ShortName + " is unable to retrieve custom columns." + vbNewLine + vbNewLine + _
                    "The following error occurred while connecting to the source library '" + SourceLibraryURL + "'." + vbNewLine + loExp.Message, _
                    "Column settings", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try

        Return True
    End Function

#End Region

#Region "GrdDetails_Events"

    Private Sub GrdDetails_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdDetails.AfterUserResize
        GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
    End Sub

    Private Sub ActionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActionButton.Click
        ' Column 0 holds the source library URL, which also keys ExportSettings.Items; column 1
        ' keys that item's DestinationLibraries.
        If IsValidSource(GrdDetails.TextMatrix(GrdDetails.Row, 0)) = True Then
            Dim lfrmColumnSettings As New frmColumnSettings
            Dim ldstLibrary As DestinationLibrary
            Dim lSelectedColItem As ListViewItem
            Dim liIndex As Integer

            ' The collection starts with only the current row, and the write-back loop applies the
            ' same choices to every row index it holds when the dialog closes.
            lfrmColumnSettings.ApplyToRows = New Collection
            lfrmColumnSettings.ApplyToRows.Add(GrdDetails.Row)

            'Export All
            ldstLibrary = ExportSettings.Items(GrdDetails.TextMatrix(GrdDetails.Row, 0)).DestinationLibraries(GrdDetails.TextMatrix(GrdDetails.Row, 1))
            ' The dialog's option buttons mirror the current mode, with "none" used when neither
            ' all nor specific columns is set.
            If ldstLibrary.ColumnSetting.IsExportAllColumns = True Then
                lfrmColumnSettings.optColumnsAll.Checked = True
            ElseIf ldstLibrary.ColumnSetting.IsExportSpecificColumns = True Then
                lfrmColumnSettings.optColumnsSelected.Checked = True
            Else
                lfrmColumnSettings.optColumnsNone.Checked = True
            End If
            lfrmColumnSettings.parentPage = Me
            ' Settings change only when the dialog returns OK and reports a change; Cancel or an
            ' unchanged OK leaves them untouched.
            If lfrmColumnSettings.ShowDialog() = DialogResult.OK AndAlso lfrmColumnSettings.HasDataChanged = True Then
                IsDirty = True
                For Each liIndex In lfrmColumnSettings.ApplyToRows
                    ldstLibrary = ExportSettings.Items(GrdDetails.TextMatrix(liIndex, 0)).DestinationLibraries(GrdDetails.TextMatrix(liIndex, 1))
                    If lfrmColumnSettings.optColumnsNone.Checked = True Then
                        ldstLibrary.ColumnSetting.SetNotToExportColumns()
                    ElseIf lfrmColumnSettings.optColumnsAll.Checked = True Then
                        ldstLibrary.ColumnSetting.SetToExportAllColumns()
                    Else
                        ldstLibrary.ColumnSetting.SetToExportSepcifiedColumns()
                        ' The list is cleared and then refilled from the checked items, so columns
                        ' unchecked in the dialog are dropped.
                        ldstLibrary.ColumnSetting.ColumnList.Clear()
                        For Each lSelectedColItem In lfrmColumnSettings.lvwColumns.CheckedItems
                            ldstLibrary.ColumnSetting.ColumnList.Add(lSelectedColItem.Tag, lSelectedColItem.Text)
                        Next
                    End If

                    ldstLibrary.ColumnSetting.EnableSynchronizeCreatedDate = lfrmColumnSettings.chkSynchronizeCreated.Checked
                    ldstLibrary.ColumnSetting.EnableSynchronizeLastModifiedDate = lfrmColumnSettings.chkSynchronizeModified.Checked
                    ldstLibrary.ColumnSetting.EnableSynchronizeCreatedBy = lfrmColumnSettings.chkSynchronizeCreatedBy.Checked
                    ldstLibrary.ColumnSetting.EnableSynchronizeLastModifiedBy = lfrmColumnSettings.chkSynchronizeModifiedBy.Checked
                    ldstLibrary.ColumnSetting.EnableSynchronizeComments = lfrmColumnSettings.chkSynchronizeComment.Checked


                    ' If neither failure option is checked, the existing UserNameFailureCase is
                    ' kept.
                    If lfrmColumnSettings.optDoNotExportFile.Checked Then
                        ldstLibrary.ColumnSetting.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.DoNotExportFile
                    ElseIf lfrmColumnSettings.optCurrentlyLoggedOnUser.Checked Then
                        ldstLibrary.ColumnSetting.UserNameFailureCase = ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
                    End If

                    ' Column 2 shows the setting's ToString summary, so the grid reflects the new
                    ' choice without being rebuilt.
                    GrdDetails.TextMatrix(liIndex, 2) = ldstLibrary.ColumnSetting.ToString
                Next
                GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
            End If
            ' The dialog is disposed whether or not it returned OK.
            lfrmColumnSettings.Dispose()
            lfrmColumnSettings = Nothing
        End If
    End Sub

#End Region

End Class
