' Shows the export file-handling setting as three main option buttons and, for the new-version
' choice, two groups of check-out options. Initialize loads ExportSettings.FileSetting into the
' controls. The click handlers only mark the page dirty and raise StatusChanged. UpdateSettings
' writes the controls back whenever the wizard moves in either direction. UpdateControls enables
' the check-out groups only while the new-version option is chosen.
Imports Pelvera.XPlica.SharePoint.Exporting.FileSetting

Public Class FileSettings


    Public Sub New(ByVal parent As Object)
        MyBase.New(parent)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Saves the current choice even when moving backwards, so edits are kept on returning to this
    ''' page; navigation is never blocked.
    ''' </summary>
    Public Overrides Function CanMoveBack() As Boolean
        UpdateSettings()
        Return True
    End Function

    Public Overrides Function CanMoveNext() As Boolean
        UpdateSettings()
        Return True
    End Function

    Public Overrides Sub Initialize()

        If (ExportSettings.FileSetting.IsLeaveAsIs) Then
            optDontOverwrite.Checked = True
        ElseIf (ExportSettings.FileSetting.IsOverwrite) Then
            optOverwrite.Checked = True
        Else
            optCreateNewVersion.Checked = True
            ' With no Case Else, an unmatched value leaves the same-user buttons as they were; if
            ' none is checked, UpdateSettings falls back to leave-as-is.
            Select Case (ExportSettings.FileSetting.CheckedOutBySameUserAction)
                Case CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
                    optCULeaveAsIs.Checked = True
                Case CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
                    optCUCheckIn.Checked = True
                Case CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
                    optCUCancelCheckout.Checked = True
            End Select
            If (ExportSettings.FileSetting.CancelCheckOutIfCheckedOutByDifferentUser) Then
                optAUCancelCheckout.Checked = True
            Else
                optAULeaveAsIs.Checked = True
            End If
        End If
        ' Runs after the buttons are set so the check-out groups start enabled or disabled to
        ' match the loaded choice.
        UpdateControls()

    End Sub

    Private Sub UpdateSettings()

        If (optDontOverwrite.Checked) Then
            ExportSettings.FileSetting.SetAsLeaveAsIS()
        ElseIf (optOverwrite.Checked) Then
            ExportSettings.FileSetting.SetAsOverwite()
        Else
            ' The check-out buttons are read only on this branch, so their state is ignored for
            ' leave-as-is and overwrite.
            Dim option_checkedBySameUser As CheckedOutBySameUserSetting
            If (optCUCheckIn.Checked) Then
                option_checkedBySameUser = CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
            ElseIf (optCUCancelCheckout.Checked) Then
                option_checkedBySameUser = CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
            Else
                option_checkedBySameUser = CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
            End If
            ExportSettings.FileSetting.SetAsNewVersion(option_checkedBySameUser, optAUCancelCheckout.Checked)
        End If

    End Sub

    Private Sub UpdateControls()

        lblAlreadyCheckedOut.Enabled = optCreateNewVersion.Checked
        pnlCurrentUser.Enabled = optCreateNewVersion.Checked
        pnlAnotherUser.Enabled = optCreateNewVersion.Checked

    End Sub

    Private Sub optMainOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDontOverwrite.Click, optCreateNewVersion.Click, optOverwrite.Click

        UpdateControls()
        IsDirty = True
        RaiseEvent StatusChanged()

    End Sub

    ''' <summary>
    ''' Sub-options never change which groups are enabled, so UpdateControls is not called here.
    ''' </summary>
    Private Sub optSubOnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCULeaveAsIs.Click, optCUCheckIn.Click, optCUCancelCheckout.Click, optAULeaveAsIs.Click, optAUCancelCheckout.Click

        IsDirty = True
        RaiseEvent StatusChanged()

    End Sub

    Public Event StatusChanged()

End Class
