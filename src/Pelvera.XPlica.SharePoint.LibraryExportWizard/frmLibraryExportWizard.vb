' Drives a seven-page wizard that builds or edits an export task that writes to a SharePoint
' library. On first activation the form asks the export manager passed to ShowDialog for the
' task's ExportSettings and hands that one object to every page, so all pages edit shared
' settings. Next and Back move an index through the page list, and ShowCurrentStep docks the
' current page and refreshes the banner and the button states. Status events from three pages keep
' the buttons and the summary text in step. Finish saves the settings before ShowDialog returns
' the saved task name.
Imports Pelvera.XPlica.SharePoint.Exporting
Imports System.ComponentModel
Imports Pelvera.Application.Logging

#Region " frmLibraryExportWizard "

Partial Public Class frmLibraryExportWizard
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

#Region "Membership Declarations"
    ''' <summary>
    ''' Ordered page list. It stays Nothing until the first Activated run builds it, which is how
    ''' that handler tells a first activation from later ones, and Closing sets it back to Nothing.
    ''' </summary>
    Private Pages As WizardPages
    ''' <summary>
    ''' Zero-based index into Pages of the page on show; 0 is the welcome page.
    ''' </summary>
    Private intCurrentStep As Integer
    Private objWelcomePage As WelcomePage
    Private WithEvents objItemsToExport As ItemsToExport
    Private objVersionSettings As VersionSettings
    Private objColumnSettings As ColumnSettings
    Private WithEvents objFileSettings As FileSettings
    Private WithEvents objTaskNamePage As TaskNamePage
    Private objSummaryPage As SummaryPage
    ''' <summary>
    ''' Settings object shared by reference with every page, loaded in Activated and saved by
    ''' Finish.
    ''' </summary>
    Private mobjExportSettings As ExportSettings
    Private mobjExportManager As ExportManager
    Private mstrTaskName As String
#End Region

#Region "Properties"
    <Browsable(False)> _
   Public Property ExportSettings() As ExportSettings
        Get
            Return mobjExportSettings
        End Get
        Set(ByVal Value As ExportSettings)
            mobjExportSettings = Value
        End Set
    End Property
#End Region

#Region "Event Procedures"

    ''' <summary>
    ''' Activated fires each time the form regains focus, so the Nothing test on Pages limits the
    ''' setup to the first activation.
    ''' </summary>
    Private Sub frmLibraryExportWizard_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If IsNothing(Pages) = True Then

            Me.Refresh()

            Pages = New WizardPages

            ' mstrTaskName and mobjExportManager are set by ShowDialog before the form is shown,
            ' so they are ready here.
            mobjExportSettings = mobjExportManager.InitializeTask(mstrTaskName)

            objWelcomePage = New WelcomePage(Me)
            objItemsToExport = New ItemsToExport(Me)
            objVersionSettings = New VersionSettings(Me)
            objColumnSettings = New ColumnSettings(Me)
            objFileSettings = New FileSettings(Me)
            objTaskNamePage = New TaskNamePage(Me, mobjExportSettings)
            objSummaryPage = New SummaryPage(Me)

            Pages.Add(objWelcomePage)
            Pages.Add(objItemsToExport)
            Pages.Add(objVersionSettings)
            Pages.Add(objColumnSettings)
            Pages.Add(objFileSettings)
            Pages.Add(objTaskNamePage)
            Pages.Add(objSummaryPage)

            Cursor.Current = Cursors.WaitCursor
            TaskManagerBase.OnProcessStatusUpdate("Loading task settings...")

            objTaskNamePage.txtExportTaskName.Text = mstrTaskName
            ' Only a new task, one with an empty name, lets the user type a name. Resetting
            ' IsDirty afterwards makes the page start clean even though its text was just filled
            ' in.
            objTaskNamePage.txtExportTaskName.ReadOnly = (mstrTaskName <> "")
            objTaskNamePage.IsDirty = False

            objSummaryPage.txtTaskName.Text = mstrTaskName
            objSummaryPage.txtFileSetting.Text = mobjExportSettings.FileSetting.ToString

            ' Every page gets the same settings instance, so a change made on one page is seen by
            ' the others and by Save.
            objWelcomePage.ExportSettings = mobjExportSettings
            objItemsToExport.ExportSettings = mobjExportSettings
            objVersionSettings.ExportSettings = mobjExportSettings
            objColumnSettings.ExportSettings = mobjExportSettings
            objFileSettings.ExportSettings = mobjExportSettings
            objTaskNamePage.ExportSettings = mobjExportSettings
            objSummaryPage.ExportSettings = mobjExportSettings
            ' Runs after ExportSettings is assigned, because the page needs the settings in place
            ' first.
            objTaskNamePage.InitializeScheduleStep()

            TaskManagerBase.OnProcessStatusUpdate("")

            intCurrentStep = 0
            ShowCurrentStep()
            lblStart.Visible = False

            Cursor.Current = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' On Cancel, the wizard asks for confirmation only when one of the five editable pages reports
    ''' changes; the welcome and summary pages are not checked. Answering No cancels the close and
    ''' keeps every page intact.
    ''' </summary>
    Private Sub frmLibraryExportWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If DialogResult = DialogResult.Cancel Then
            If objItemsToExport.IsDirty = True OrElse objVersionSettings.IsDirty = True OrElse _
                    objColumnSettings.IsDirty = True OrElse objFileSettings.IsDirty = True OrElse _
                    objTaskNamePage.IsDirty = True Then
                If MessageBox.Show(Me, "This action will clear all changes made in this session." & _
                    ControlChars.NewLine & ControlChars.NewLine & "Do you wish to proceed?", _
                    "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then

                    'the above message box is a YesNo message box, so that choosing to proceed lets the wizard close.

                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If

        ' Once closing goes ahead, every page is disposed and Pages is set back to Nothing.
        objWelcomePage.Dispose()
        objWelcomePage = Nothing

        objItemsToExport.Dispose()
        objItemsToExport = Nothing

        objVersionSettings.Dispose()
        objVersionSettings = Nothing

        objColumnSettings.Dispose()
        objColumnSettings = Nothing

        objFileSettings.Dispose()
        objFileSettings = Nothing

        objTaskNamePage.Dispose()
        objTaskNamePage = Nothing

        objSummaryPage.Dispose()
        objSummaryPage = Nothing

        Pages.Clear()
        Pages = Nothing

    End Sub

    ''' <summary>
    ''' The flag is cleared before the current page's CanMoveNext check and set again only if the
    ''' move goes ahead, so the button-state queries in ShowCurrentStep run with it True. A refused
    ''' move leaves it False.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        objTaskNamePage.CalledByButtonVisibilityRequest = False
        If Pages(intCurrentStep).CanMoveNext Then
            objTaskNamePage.CalledByButtonVisibilityRequest = True
            intCurrentStep += 1
            ShowCurrentStep()
        End If
    End Sub

    ''' <summary>
    ''' Back mirrors Next, using CanMoveBack and decrementing the index.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        objTaskNamePage.CalledByButtonVisibilityRequest = False
        If Pages(intCurrentStep).CanMoveBack Then
            objTaskNamePage.CalledByButtonVisibilityRequest = True
            intCurrentStep -= 1
            ShowCurrentStep()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Finish validates only the task-name page, then saves. Settings with no name yet are saved
    ''' under the trimmed text the user typed, and an existing task is saved in place. Setting
    ''' DialogResult to OK closes the modal form; if validation fails the form stays open.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFinish.Click
        Try
            objTaskNamePage.CalledByButtonVisibilityRequest = False

            If objTaskNamePage.CanMoveNext Then
                objTaskNamePage.CalledByButtonVisibilityRequest = True
                Cursor.Current = Cursors.WaitCursor

                If mobjExportSettings.TaskName = "" Then
10:                 mobjExportSettings.SaveAs(Trim(objTaskNamePage.txtExportTaskName.Text))
                Else
20:                 mobjExportSettings.Save()
                End If

30:
                'remember the choice made by the user in the current session
40:             TaskManagerBase.RunTaskNow = objTaskNamePage.optRunNow.Checked

                Cursor.Current = Cursors.Default

                Me.DialogResult = DialogResult.OK
            End If

        Catch Ex As Exception
            ' A failure while saving is logged with the class name, the method name and the VB
            ' error details, then shown to the user. DialogResult stays unset, so the wizard
            ' remains open for another try.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
            Cursor.Current = Cursors.Default
            MessageBox.Show(Me, "The export task could not be saved." & ControlChars.NewLine & ControlChars.NewLine & _
                Ex.Message, "Export Task Wizard (To SharePoint Library)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Restores the cursor on every path, including when validation fails.
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Raised by the items page. Next follows that page alone, while Finish also needs a valid task
    ''' name. HasLibraryItemsChanged is copied to the column and version pages as their
    ''' HasDataChanged flag.
    ''' </summary>
    Private Sub objItemsToExport_StatusChanged(ByVal HasLibraryItemsChanged As Boolean) Handles objItemsToExport.StatusChanged
        objTaskNamePage.CalledByButtonVisibilityRequest = True
        btnNext.Enabled = objItemsToExport.CanMoveNext
        btnFinish.Enabled = objItemsToExport.CanMoveNext() AndAlso objTaskNamePage.CanMoveNext()
        objColumnSettings.HasDataChanged = HasLibraryItemsChanged
        objVersionSettings.HasDataChanged = HasLibraryItemsChanged
        objTaskNamePage.CalledByButtonVisibilityRequest = False
    End Sub

    ''' <summary>
    ''' Keeps the summary's task name equal to the trimmed text on the task-name page, and sets both
    ''' Next and Finish from that page's CanMoveNext.
    ''' </summary>
    Private Sub objTaskNamePage_StatusChanged() Handles objTaskNamePage.StatusChanged
        objTaskNamePage.CalledByButtonVisibilityRequest = True
        btnNext.Enabled = objTaskNamePage.CanMoveNext
        btnFinish.Enabled = objTaskNamePage.CanMoveNext
        objSummaryPage.txtTaskName.Text = Trim(objTaskNamePage.txtExportTaskName.Text)
        objTaskNamePage.CalledByButtonVisibilityRequest = False
    End Sub

    ''' <summary>
    ''' Maps the radio buttons on the file page to one FileSetting mode: don't overwrite, overwrite,
    ''' or otherwise a new version whose check-out handling comes from the second group of options.
    ''' Example: with neither of the first two checked and optCUCheckIn checked, the result is
    ''' SetAsNewVersion(CheckInIfCheckedOutBySameUser, optAUCancelCheckout.Checked).
    ''' </summary>
    Private Sub objFileSettings_StatusChanged() Handles objFileSettings.StatusChanged

        If objFileSettings.optDontOverwrite.Checked = True Then
            ExportSettings.FileSetting.SetAsLeaveAsIS()
        ElseIf objFileSettings.optOverwrite.Checked = True Then
            ExportSettings.FileSetting.SetAsOverwite()
        Else
            Dim intCheckedOutBySameUserSetting As FileSetting.CheckedOutBySameUserSetting

            If objFileSettings.optCULeaveAsIs.Checked = True Then
                intCheckedOutBySameUserSetting = FileSetting.CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
            ElseIf objFileSettings.optCUCheckIn.Checked = True Then
                intCheckedOutBySameUserSetting = FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
            Else
                ' Cancelling the check-out is the fallback when neither optCULeaveAsIs nor
                ' optCUCheckIn is checked.
                intCheckedOutBySameUserSetting = FileSetting.CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
            End If

            ExportSettings.FileSetting.SetAsNewVersion(intCheckedOutBySameUserSetting, objFileSettings.optAUCancelCheckout.Checked)

        End If

        ' The summary text is rebuilt from FileSetting.ToString after every change.
        objSummaryPage.txtFileSetting.Text = ExportSettings.FileSetting.ToString

    End Sub

#End Region

#Region "Methods "

    ''' <summary>
    ''' Only one page is hosted at a time. The page already in ContainerPanel is detached, not
    ''' disposed, before the new one is docked.
    ''' </summary>
    Private Sub ShowCurrentStep()

        If ContainerPanel.Controls.Count > 0 Then
            ContainerPanel.Controls(0).Parent = Nothing
        End If

        Pages(intCurrentStep).Parent = ContainerPanel
        Pages(intCurrentStep).Dock = DockStyle.Fill
        SmallBannerLabel.Text = Pages(intCurrentStep).ViewDescription
        If intCurrentStep = 0 Then
            BannerLabel.Text = Pages(intCurrentStep).ViewTitle
        Else
            ' The welcome page is not counted as a step. With seven pages, step 1 is the items
            ' page, and the banner runs from "Step 1 of 6" to "Step 6 of 6" on the summary.
            BannerLabel.Text = "Step " & intCurrentStep & " of " & Pages.Count - 1 & ": " & Pages(intCurrentStep).ViewTitle
        End If

        ' Initialize runs on every visit, after the page is docked and before the button states
        ' are read.
        Pages(intCurrentStep).Initialize()

        btnNext.Enabled = Pages(intCurrentStep).CanMoveNext
        btnBack.Enabled = Pages(intCurrentStep).CanMoveBack

        If IsNothing(objItemsToExport) = True Then
            Exit Sub
        End If
        ' Finish is off on the welcome page; elsewhere both the items page and the task-name page
        ' must allow moving on.
        btnFinish.Enabled = (intCurrentStep > 0 And objItemsToExport.CanMoveNext) AndAlso objTaskNamePage.CanMoveNext

    End Sub

    ''' <summary>
    ''' Stores the manager and the name for the Activated handler, then shows the form modally.
    ''' TaskName is ByRef: it comes back empty unless the result is OK, in which case it holds the
    ''' name the settings were saved under.
    ''' </summary>
    Friend Function ShowDialog(ByVal ExportManager As ExportManager, ByRef TaskName As String) As System.Windows.Forms.DialogResult

        mobjExportManager = ExportManager
        mstrTaskName = TaskName

        If TaskName <> "" Then
            Me.Text = Me.Text & " - " & TaskName
        End If

        Dim dlgShowReturn As System.Windows.Forms.DialogResult

        dlgShowReturn = MyBase.ShowDialog()

        TaskName = ""
        If dlgShowReturn = System.Windows.Forms.DialogResult.OK Then
            TaskName = mobjExportSettings.TaskName
        End If

        Return dlgShowReturn

    End Function

#End Region

End Class

#End Region
