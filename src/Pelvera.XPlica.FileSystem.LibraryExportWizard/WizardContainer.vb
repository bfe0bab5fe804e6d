' A wizard form that shows one view at a time in ContainerPanel and steps through a fixed, ordered
' list of view names with Back and Next. Each view is built on first visit, cached by name and
' reused on later visits, and all views share one WizardModel opened on the settings database.
' Before every switch, a dirty view marks the cached views that depend on it as dirty. Each view
' is given this form as its INavigator, which exposes SetButtonVisibility and the dirty flag.
' Finish and Cancel only set DialogResult, and closing with Cancel asks for confirmation.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class WizardContainer
    Inherits System.Windows.Forms.Form
    Implements INavigator


    ''' <summary>
    ''' Maps each view name to the FormView built for it. Entries are never removed, so a view keeps
    ''' its state when the user goes back and forth.
    ''' </summary>
    Private ViewContainer As Hashtable = Nothing
    ''' <summary>
    ''' The order of names defines the wizard's steps, and GetViewName moves through them by index.
    ''' </summary>
    Private ViewNames As ArrayList = Nothing
    ''' <summary>
    ''' Stays Nothing until the first activation, which is how Navigate knows to show the first
    ''' view.
    ''' </summary>
    Private CurrentView As FormView = Nothing

    ''' <summary>
    ''' A single model instance is passed to every view, so choices made on one step are visible to
    ''' the later steps.
    ''' </summary>
    Private model As WizardModel

    Const NAVIGATE_NEXT As String = "next"
    Const NAVIGATE_BACK As String = "back"

    ''' <summary>
    ''' nMaxStep is the last index, which is 6 for seven names. nCurrentStep is the index
    ''' GetViewName last resolved, and 0 means the first view, which gets no "Step" prefix.
    ''' </summary>
    Dim nMaxStep, nCurrentStep As Integer

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.model = New WizardModel("XPlicaGlobalSettings.mdb")
        ' Must run before OnLoad calls Navigate, which reads ViewNames.
        InitializeViewList()
        InitializeBanner()

    End Sub

    Private _isDirty As Boolean
    ''' <summary>
    ''' True only while SetButtonVisibility is running, and read through
    ''' CalledByButtonVisibilityRequest.
    ''' </summary>
    Private _calledByButtonVisibility As Boolean

    ''' <summary>
    ''' With a view, the buttons follow its flags. With Nothing, only Cancel stays enabled.
    ''' chkRunNow is hidden and disabled in both branches.
    ''' </summary>
    Public Sub SetButtonVisibility(ByVal view As IWizardViewTransition) Implements INavigator.SetButtonVisibility

        _calledByButtonVisibility = True
        If Not view Is Nothing Then
            Me.btnFinish.Enabled = view.SupportsFinish
            Me.btnCancel.Enabled = view.SupportsCancel
            Me.chkRunNow.Visible = False
            Me.chkRunNow.Enabled = False
            Me.btnBack.Enabled = view.DoBack
            Me.btnNext.Enabled = view.DoNext
        Else
            Me.btnBack.Enabled = False
            Me.btnNext.Enabled = False
            Me.chkRunNow.Visible = False
            Me.chkRunNow.Enabled = False
            Me.btnFinish.Enabled = False
            Me.btnCancel.Enabled = True

        End If
        _calledByButtonVisibility = False
    End Sub

    Public Property IsDirty() As Boolean Implements INavigator.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal Value As Boolean)
            _isDirty = Value
        End Set
    End Property

    Public ReadOnly Property CalledByButtonVisibilityRequest() As Boolean Implements INavigator.CalledByButtonVisibilityRequest
        Get
            Return _calledByButtonVisibility
        End Get
    End Property

    Public ReadOnly Property WizardName() As String
        Get
            Return "Export Task Wizard (To File System)"
        End Get
    End Property

    Private _bannerText As String
    Public Property BannerText() As String
        Get
            Return _bannerText
        End Get
        Set(ByVal Value As String)
            ' Repaints the label at once instead of waiting for the next paint cycle.
            _bannerText = Value
            BannerLabel.Text = Value
            BannerLabel.Refresh()
        End Set
    End Property

    Private _smallBannerText As String
    Public Property SmallBannerText() As String
        Get
            Return _smallBannerText
        End Get
        Set(ByVal Value As String)
            _smallBannerText = Value
            SmallBannerLabel.Text = Value
            SmallBannerLabel.Refresh()
        End Set
    End Property

    Private Sub InitializeBanner()
        Me.Text = WizardName
        _bannerText = String.Empty
        _smallBannerText = String.Empty
    End Sub

    Private ReadOnly Property LastViewName() As String
        Get
            Return ViewNames(ViewNames.Count - 1)
        End Get
    End Property

    Private ReadOnly Property FirstViewName() As String
        Get
            Return ViewNames(0)
        End Get
    End Property

    ''' <summary>
    ''' Assumes the panel holds at most one control, the active view. It returns Nothing when the
    ''' panel is empty. Because Option Strict is Off, the control is cast to the interface at
    ''' runtime, and this throws if the control does not implement it.
    ''' </summary>
    Private Function GetActiveView() As IView
        If ContainerPanel.Controls.Count > 0 Then
            Return ContainerPanel.Controls.Item(0)
        End If
    End Function

    Private Function GetCurrentTransition() As IWizardViewTransition
        If ContainerPanel.Controls.Count > 0 Then
            Return ContainerPanel.Controls.Item(0)
        End If
    End Function
    Private Function GetActiveWizardViewTransition() As IWizardViewTransition
        Dim view As IView = GetActiveView()
        Return view

    End Function

    ''' <summary>
    ''' Compares by reference, so it is True only for the very instance in the panel.
    ''' </summary>
    Private Function IsViewDisplayed(ByRef view As IView) As Boolean
        Dim result As Boolean = False
        Dim activeView As Control = Nothing

        If ContainerPanel.Controls.Count > 0 Then
            activeView = ContainerPanel.Controls.Item(0)
            result = Not activeView Is Nothing AndAlso activeView Is view
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the neighbouring name, or an empty string when the name is unknown or the move would
    ''' leave the list. It also sets nCurrentStep, but only on success. Example: Next from
    ''' "Versioning" (index 2) gives index 3, "MetadataFile", and nCurrentStep becomes 3. Back from
    ''' "ExportOption" gives index -1, so the result is empty and the step is unchanged.
    ''' </summary>
    Private Function GetViewName(ByVal currentViewName As String, Optional ByVal bNext As Boolean = True) As String
        Dim nIndex As Integer
        Dim strViewName As String = String.Empty

        nIndex = -1
        nIndex = ViewNames.IndexOf(currentViewName)

        If nIndex <> -1 Then

            If bNext Then
                nIndex = nIndex + 1
            Else
                nIndex = nIndex - 1
            End If

            If nIndex >= 0 And nIndex < ViewNames.Count Then
                strViewName = ViewNames(nIndex)
                nCurrentStep = nIndex
            End If

        End If

        Return strViewName
    End Function

    ''' <summary>
    ''' Each grid step gets its own controller, and that controller decides what the shared GridView
    ''' lists and edits. ActivateView only passes names taken from ViewNames, and each of those
    ''' names has a case here.
    ''' </summary>
    Private Function GetNewFormView(ByVal viewName As String) As FormView

        Dim view As FormView = Nothing
        Dim controller As IGridViewController

        Select Case viewName

            Case "ExportOption"
                view = New ExportOptionView(viewName, Me)

            Case "SourceUrls"
                controller = New SourceInfoController()
                view = New GridView( _
                    viewName, _
                    "Select items", _
                    "Select a library, folder or files to export by clicking Add button. Click Remove button to remove the selected items from the task.", _
                    Me, model, controller)

            Case "Versioning"
                controller = New VersionInfoController()
                view = New GridView( _
                    viewName, _
                    "Select file versions", _
                    "Specify the file versions you wish to export by clicking Edit button. By default, latest version of the file will be exported.", _
                    Me, model, controller)

            Case "MetadataFile"
                controller = New MetadataInfoController()
                view = New GridView( _
                    viewName, _
                    "Specify metadata options", _
                    "Select file properties (SharePoint columns) and specify file format (CSV/MDB/XLS) to export metadata for selected items.", _
                    Me, model, controller)

            Case "Destination"
                controller = New DestinationInfoController()
                view = New GridView( _
                    viewName, _
                    "Specify destination path", _
                    "Specify destination path to store files and associated metadata by clicking Edit button.", _
                    Me, model, controller)

            Case "ExportTaskName"
                view = New ExportTaskNameView(viewName, model, Me)

            Case "Summary"
                controller = New SummaryViewController()
                view = New SummaryView( _
                    viewName, _
                    Me, model, controller)

        End Select

        ' Makes sure every view has Model set, including ExportOptionView, which does not receive
        ' the model in its constructor.
        view.Model = model

        Return view
    End Function

    ''' <summary>
    ''' The Contains check keeps a reused cached view from being added twice.
    ''' </summary>
    Private Sub AddFormView(ByRef view As FormView)
        If Not view Is Nothing AndAlso Not Me.ContainerPanel.Controls.Contains(view) Then
            Me.ContainerPanel.Controls.Add(view)
        End If
    End Sub

    ''' <summary>
    ''' Painting is frozen while the views are swapped and released by passing 0 at the end.
    ''' OnBeforeDeactiviate runs even when viewName is empty, for example on Back at the first step,
    ''' so dirty propagation and flag clearing still happen there.
    ''' </summary>
    Private Sub ActivateView(ByVal viewName As String)
        Common.LockWindowUpdate(Me.Handle.ToInt32())

        OnBeforeDeactiviate()

        If viewName <> String.Empty And ViewNames.Contains(viewName) Then
            Dim view As FormView
            DeactivateCurrentView()

            If ViewContainer.ContainsKey(viewName) Then
                'Use cached view.
                view = ViewContainer(viewName)
            Else
                'Create new View.
                view = GetNewFormView(viewName)
                ViewContainer.Add(view.ViewName, view)
                ' A newly built view starts dirty, the same state OnBeforeDeactiviate gives to
                ' invalidated cached views.
                view.IsDirty = True
            End If

            AddFormView(view)
            view.Activate()

            Dim str As String
            ' For example, moving to "MetadataFile" sets nCurrentStep to 3, which gives "Step 3 of
            ' 6: " followed by the view's banner.
            If Not nCurrentStep = 0 Then
                str = "Step " & nCurrentStep & " of " & nMaxStep & ": "
            Else
                str = ""
            End If

            Dim strTitle As String = str & view.BannerText

            BannerText = strTitle
            SmallBannerText = view.SmallBannerText

            CurrentView = view
        End If
        Common.LockWindowUpdate(0)
    End Sub

    ''' <summary>
    ''' When the view being left is dirty, this marks the cached views that depend on it.
    ''' "ExportOption" invalidates SourceUrls and MetadataFile. "SourceUrls" invalidates Versioning,
    ''' MetadataFile and Destination. Any dirty view invalidates Summary. Views that have not been
    ''' built yet need no marking, because they start dirty when created.
    ''' </summary>
    Private Sub OnBeforeDeactiviate()
        If Not CurrentView Is Nothing Then
            If CurrentView.Navigator.IsDirty Then
                Select Case CurrentView.ViewName
                    Case "ExportOption"

                        ValidateViewList()

                        If ViewContainer.ContainsKey("SourceUrls") Then
                            CType(ViewContainer("SourceUrls"), IView).IsDirty = True
                        End If

                        If ViewContainer.ContainsKey("MetadataFile") Then
                            CType(ViewContainer("MetadataFile"), IView).IsDirty = True
                        End If

                    Case "SourceUrls"

                        If ViewContainer.ContainsKey("Versioning") Then
                            CType(ViewContainer("Versioning"), IView).IsDirty = True
                        End If

                        If ViewContainer.ContainsKey("MetadataFile") Then
                            CType(ViewContainer("MetadataFile"), IView).IsDirty = True
                        End If

                        If ViewContainer.ContainsKey("Destination") Then
                            CType(ViewContainer("Destination"), IView).IsDirty = True
                        End If
                End Select

                If ViewContainer.ContainsKey("Summary") Then
                    CType(ViewContainer("Summary"), IView).IsDirty = True
                End If

            End If
            ' The flag is cleared whether or not it was set, so only changes made after this point
            ' trigger propagation next time.
            CurrentView.Navigator.IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Removes the panel's control only when there is exactly one, which keeps to the
    ''' one-view-at-a-time layout.
    ''' </summary>
    Private Sub DeactivateCurrentView()
        If Not CurrentView Is Nothing Then
            CurrentView.Deactivate()
            If ContainerPanel.Controls.Count = 1 Then
                ContainerPanel.Controls.RemoveAt(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These guards allow the move when the panel is empty. Otherwise the active view's own flag
    ''' decides.
    ''' </summary>
    Private Function CanMoveNext() As Boolean
        Dim view As IWizardViewTransition = GetCurrentTransition()
        If view Is Nothing Then Return True
        Return view.DoNext
    End Function
    Private Function CanMoveBack() As Boolean
        Dim view As IWizardViewTransition = GetCurrentTransition()
        If view Is Nothing Then Return True
        Return view.DoBack
    End Function
    Private Function CanCancel() As Boolean
        Dim view As IWizardViewTransition = GetCurrentTransition()
        If view Is Nothing Then Return True
        Return view.DoCancel
    End Function
    Private Function CanFinish() As Boolean
        Dim view As IWizardViewTransition = GetCurrentTransition()
        If view Is Nothing Then Return True
        Return view.DoFinish
    End Function

    ''' <summary>
    ''' The first call shows the first view whatever the direction, and OnLoad relies on this.
    ''' Strings other than "next" and "back" are ignored.
    ''' </summary>
    Private Sub Navigate(ByVal navigateValue As String)
        If CurrentView Is Nothing Then
            ActivateView(FirstViewName)
        Else
            If navigateValue = NAVIGATE_NEXT Or navigateValue = NAVIGATE_BACK Then
                ActivateView(GetViewName(CurrentView.ViewName, navigateValue = NAVIGATE_NEXT))
            End If
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        If CanMoveNext() Then
            Navigate(NAVIGATE_NEXT)
        End If
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        If CanMoveBack() Then
            Navigate(NAVIGATE_BACK)
        End If
    End Sub

    ''' <summary>
    ''' When the form is shown as a dialog, setting DialogResult closes it, and OnClosing then asks
    ''' the user to confirm.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If CanCancel() Then
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        If CanFinish() Then
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Seven names give nMaxStep = 6, so "ExportOption" carries no step prefix and the others read
    ''' from "Step 1 of 6" to "Step 6 of 6".
    ''' </summary>
    Private Sub InitializeViewList()

        ViewContainer = New Hashtable()
        ViewNames = New ArrayList()

        ViewNames.Add("ExportOption")
        ViewNames.Add("SourceUrls")
        ViewNames.Add("Versioning")
        ViewNames.Add("MetadataFile")
        ViewNames.Add("Destination")
        ViewNames.Add("ExportTaskName")
        ViewNames.Add("Summary")
        ViewNames.TrimToSize()

        nMaxStep = ViewNames.Count - 1
        nCurrentStep = 0
        ValidateViewList()

    End Sub

    ''' <summary>
    ''' Recomputes nMaxStep from the current number of names. It is called again when a dirty
    ''' "ExportOption" view is left.
    ''' </summary>
    Private Sub ValidateViewList()
        ViewNames.TrimToSize()
        nMaxStep = ViewNames.Count - 1
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        Navigate(NAVIGATE_NEXT)
    End Sub

    ''' <summary>
    ''' The title is set before the sources are loaded, so it shows the task name even if loading
    ''' fails. Errors are shown in a message box instead of being raised, so the caller carries on.
    ''' </summary>
    Public Sub LoadExportTaskDetails(ByVal exportTaskName As String)

        Try
            model.ExportTaskName = exportTaskName
            Me.Text = WizardName & " - " & model.ExportTaskName
            model.LoadExportSources()
        Catch ex As Exception
            MessageBox.Show(ex.Message, WizardName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when there is no model.
    ''' </summary>
    Public ReadOnly Property TaskName() As String
        Get
            If Not Me.model Is Nothing Then
                Return Me.model.ExportTaskName
            Else
                Return ""
            End If

        End Get
    End Property

    Private _cancelClicked As Boolean

    ''' <summary>
    ''' Only a Cancel result prompts. The default button is No, and answering No cancels the close,
    ''' so the wizard stays open on the current view.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Me.DialogResult = DialogResult.Cancel Then
            If MessageBox.Show("Are you sure you want to close this wizard?", WizardName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

End Class
