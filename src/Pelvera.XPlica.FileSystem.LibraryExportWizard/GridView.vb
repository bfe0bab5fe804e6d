' A wizard page that lists export sources in a grid and hands the list work (loading, adding,
' editing, removing, saving) to an IGridViewController. The constructor links that controller to
' this page and the model, and fixes once what the action button does. Button clicks are re-raised
' as this page's own AddButtonClicked and ActionButtonClicked events, which the controller
' handles. After an add or remove, the page refreshes the navigator buttons and enables the action
' button only while export sources exist. Going Back saves through the controller, and going Next
' also saves but is refused while the source list is empty.
#Region " Imports "

Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports AxVSFlex7U
Imports Pelvera.Application.Utility

#End Region ' Imports

Public Class GridView
    Inherits FormView
    Implements IWizardViewTransition

#Region " Constructor "

    Public Sub New( _
            ByVal viewName As String, _
            ByVal bannerText As String, _
            ByVal smallBannerText As String, _
            ByVal navigator As INavigator, _
            ByRef model As WizardModel, _
            ByRef controller As IGridViewController)

        MyBase.New(viewName, bannerText, smallBannerText, navigator)
        Me.Model = model
        Me.Controller = controller
        Me.Controller.View = Me
        Me.Controller.Model = Me.InternalModel
        InitializeComponent()

        ' The Add button reaches the controller only through this event, which AddButton_Click
        ' raises.
        AddHandler AddButtonClicked, AddressOf Me.Controller.OnAdd
        ' If the controller allows neither edit nor remove, the button keeps the text "No Action"
        ' and gets no controller handler.
        Me.ActionButton.Visible = True
        Me.ActionButton.Text = "No Action"
        ' Edit takes precedence, so a controller that allows both edit and remove gets only Edit.
        If Me.Controller.CanEdit Then
            Me.ActionButton.Text = ACTION_EDIT

            AddHandler ActionButtonClicked, AddressOf Me.Controller.OnEdit

        ElseIf Me.Controller.CanRemove Then
            Me.ActionButton.Text = ACTION_REMOVE

            AddHandler ActionButtonClicked, AddressOf Me.Controller.OnRemove

        End If

        ' The grid handlers are attached after InitializeComponent, once ContentGrid exists.
        AddHandler ContentGrid.KeyDownEvent, AddressOf Grid.OnGridKeyDown
        AddHandler ContentGrid.Enter, AddressOf Grid.OnGridGotFocus
        AddHandler ContentGrid.Leave, AddressOf Grid.OnGridLostFocus
        ' Both DblClick handlers fire, in the order they are attached, so row expansion runs
        ' before the edit shortcut in OnContentGridDoubleClick.
        AddHandler ContentGrid.DblClick, AddressOf Grid.OnGridRowExpanded
        AddHandler ContentGrid.DblClick, AddressOf OnContentGridDoubleClick
        AddHandler ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize

    End Sub

#End Region ' Constructor

#Region " Event "

    Public Delegate Sub ButtonClickedEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event ActionButtonClicked As ButtonClickedEventHandler

    Public Event AddButtonClicked As ButtonClickedEventHandler

#End Region ' Event

#Region " Variables "

    Private Controller As IGridViewController

    ''' <summary>
    ''' These strings serve both as button captions and as the values that ActionButton_Click and
    ''' OnContentGridDoubleClick compare against, so the two must stay identical; the ampersand
    ''' marks the access key.
    ''' </summary>
    Private Const ACTION_EDIT As String = "&Edit..."
    Private Const ACTION_REMOVE As String = "&Remove"

#End Region ' Variables

#Region " Function/Procedure "

    ''' <summary>
    ''' The controller prepares the grid first, and then column alignment and sizing are applied to
    ''' it.
    ''' </summary>
    Public Overrides Sub Initialize()
        Me.Controller.Initialize(Me.ContentGrid)
        Grid.SetColAlignmentContentGrid(Me.ContentGrid)
        Grid.ResizeContentGrid(Me.ContentGrid)
        Me.AddButton.Visible = Me.Controller.CanAdd
        ' With zero export sources the action button is disabled, since there is nothing to edit
        ' or remove.
        Me.ActionButton.Enabled = Me.InternalModel.ExportSources.Count > 0
        Me.ViewOptionBox.Visible = Me.Controller.SupportsOption
        Me.ViewOptionBox.Text = Me.Controller.OptionBoxText
        Me.ViewOptionBox.Checked = Me.Controller.OptionBox

    End Sub

    Public Overrides Sub Load()
        Me.Controller.Load()

    End Sub

#End Region ' Function/Procedure

#Region " IWizardViewTransition Implementation "

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True

        End Get

    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return False

        End Get

    End Property

    ''' <summary>
    ''' Whether the page may go back depends on the controller's Save result.
    ''' </summary>
    Public Function DoBack() As Boolean Implements IWizardViewTransition.DoBack
        Return Me.Controller.Save()

    End Function

    Public Function DoCancel() As Boolean Implements IWizardViewTransition.DoCancel
        Return True

    End Function

    Public Function DoFinish() As Boolean Implements IWizardViewTransition.DoFinish
        Return False

    End Function

    ''' <summary>
    ''' An empty source list blocks Next without calling Save; for example, a Count of 0 returns
    ''' False.
    ''' </summary>
    Public Function DoNext() As Boolean Implements IWizardViewTransition.DoNext
        If (Me.InternalModel.ExportSources.Count = 0) Then
            Return False

        Else
            Return Me.Controller.Save()

        End If

    End Function

#End Region ' IWizardViewTransition Implementation

#Region " Event Handling "

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        RaiseEvent AddButtonClicked(sender, e)
        ' An add can change the source count, so the navigator buttons and the action button are
        ' re-evaluated.
        Me.Navigator.SetButtonVisibility(Me)
        Me.ActionButton.Enabled = Me.InternalModel.ExportSources.Count > 0

    End Sub

    Private Sub ActionButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActionButton.Click
        RaiseEvent ActionButtonClicked(sender, e)
        Dim actionBtn As Button = CType(sender, Button)
        ' Only Remove changes the number of sources, so an Edit click leaves the navigation state
        ' as it is.
        If actionBtn.Text = ACTION_REMOVE Then
            Me.Navigator.SetButtonVisibility(Me)
            Me.ActionButton.Enabled = Me.InternalModel.ExportSources.Count > 0

        End If

    End Sub

    ''' <summary>
    ''' Double-clicking acts as a shortcut for Edit, but only on a data row and only while the
    ''' button reads Edit and is enabled. Subtotal rows fire only under LoadListLevel, and ordinary
    ''' rows fire only under LoadListItemLevel; for example, double-clicking an item row under
    ''' LoadListLevel does nothing here.
    ''' </summary>
    Private Sub OnContentGridDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mouseRow As Integer = Me.ContentGrid.MouseRow
        If mouseRow >= Me.ContentGrid.FixedRows Then
            If Me.ActionButton.Text = ACTION_EDIT And Me.ActionButton.Enabled Then
                If Me.ContentGrid.IsSubtotal(mouseRow) Then
                    If Me.Controller.LoadStyle = LoadStyleType.LoadListLevel Then
                        RaiseEvent ActionButtonClicked(ActionButton, New System.EventArgs)

                    End If

                Else
                    If Me.Controller.LoadStyle = LoadStyleType.LoadListItemLevel Then
                        RaiseEvent ActionButtonClicked(ActionButton, New System.EventArgs)

                    End If

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Selecting a fixed row leaves the button as it is. If LoadStyle shares bits with
    ''' LoadListLevel, only subtotal rows enable the button; otherwise any data row enables it.
    ''' </summary>
    Private Sub ContentGrid_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentGrid.SelChange
        Dim selRow As Integer = Me.ContentGrid.Row
        If (selRow >= Me.ContentGrid.FixedRows) Then
            If Me.Controller.LoadStyle And LoadStyleType.LoadListLevel Then
                Me.ActionButton.Enabled = Me.ContentGrid.IsSubtotal(selRow)

            Else
                Me.ActionButton.Enabled = True

            End If

        End If

    End Sub

    ''' <summary>
    ''' The option is passed straight to the controller, and the page is marked dirty so the change
    ''' is tracked.
    ''' </summary>
    Private Sub ViewOptionBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewOptionBox.CheckedChanged
        Me.Controller.OptionBox = Me.ViewOptionBox.Checked
        Me.IsDirty = True

    End Sub

#End Region ' Event Handling

End Class ' Class GridView
