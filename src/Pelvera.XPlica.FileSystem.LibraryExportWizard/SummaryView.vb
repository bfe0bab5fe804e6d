' The final wizard page, showing the task name, the chosen export mode and the overwrite setting
' as labels. Below them, a grid lists the export sources, filled by an IGridViewController that
' the constructor links to this page and the model. Back, Cancel and Finish are allowed, but Next
' is not. Finish saves the export sources and copies the model's RunNow flag into
' TaskManagerBase.RunTaskNow.
#Region " Imports "

Imports System.Windows.Forms
Imports AxVSFlex7U

#End Region ' Imports

Public Class SummaryView
    Inherits FormView
    Implements IWizardViewTransition

#Region " Constructor "

    Public Sub New( _
            ByVal viewName As String, _
            ByVal navigator As INavigator, _
            ByRef model As WizardModel, _
            ByRef controller As IGridViewController)
        MyBase.New( _
            viewName, _
            "View summary", _
            "Task summary information is shown below. To change any of the settings, Click Back button. To continue with the export, Click Finish button.", _
            navigator)
        Me.Model = model
        Me.Controller = controller
        Me.Controller.View = Me
        Me.Controller.Model = Me.InternalModel
        InitializeComponent()
        ' Unlike the list page, no edit-by-double-click handler is attached, so the summary grid
        ' only expands rows.
        AddHandler ContentGrid.KeyDownEvent, AddressOf Grid.OnGridKeyDown
        AddHandler ContentGrid.Enter, AddressOf Grid.OnGridGotFocus
        AddHandler ContentGrid.Leave, AddressOf Grid.OnGridLostFocus
        AddHandler ContentGrid.DblClick, AddressOf Grid.OnGridRowExpanded
        AddHandler ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize

    End Sub

#End Region ' Constructor

#Region " Variables "

    Private Controller As IGridViewController

#End Region ' Variables

#Region " Functions/Procedures "

    Public Overrides Sub Initialize()
        Me.lblExportTaskName.Text = Me.InternalModel.ExportTaskName
        ' Both flags set gives "both"; ExportPhysicalFile alone gives "physical files only"; any
        ' other case, including both flags false, gives "metadata only".
        If (Me.InternalModel.CreateMetadataFile And Me.InternalModel.ExportPhysicalFile) Then
            Me.lblExportOption.Text = "Export both physical files and metadata"

        ElseIf Me.InternalModel.ExportPhysicalFile Then
            Me.lblExportOption.Text = "Export physical files only"

        Else
            Me.lblExportOption.Text = "Export metadata only"

        End If

        ' The overwrite line appears only when overwriting is on, and its wording names files or
        ' the metadata file depending on ExportPhysicalFile.
        If Me.InternalModel.OverwriteExisting Then
            Me.lblOverwriteExisting.Visible = True
            If Me.InternalModel.ExportPhysicalFile Then
                Me.lblOverwriteExisting.Text = "Overwrite files if it already exists in the destination location"

            Else
                Me.lblOverwriteExisting.Text = "Overwrite metadata file if it already exists in the destination location"

            End If

        Else
            Me.lblOverwriteExisting.Visible = False
            Me.lblOverwriteExisting.Text = "Overwrite files if it already exists in the destination location"

        End If

        ' The labels are filled first, and then the controller prepares the grid before alignment
        ' and sizing are applied.
        Me.Controller.Initialize(Me.ContentGrid)
        Grid.SetColAlignmentContentGrid(Me.ContentGrid)
        Grid.ResizeContentGrid(Me.ContentGrid)

    End Sub

    Public Overrides Sub Load()
        Me.Controller.Load()

    End Sub

#End Region ' Functions/Procedures 

#Region " IWizardViewTransition Implementation "

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True

        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return True

        End Get
    End Property

    ''' <summary>
    ''' Back needs no save step here because the summary edits nothing.
    ''' </summary>
    Public Function DoBack() As Boolean Implements IWizardViewTransition.DoBack
        Return True

    End Function

    Public Function DoCancel() As Boolean Implements IWizardViewTransition.DoCancel
        Return True

    End Function

    ''' <summary>
    ''' The export sources are saved before the run flag is set, and True is always returned, so
    ''' Finish always proceeds.
    ''' </summary>
    Public Function DoFinish() As Boolean Implements IWizardViewTransition.DoFinish
        Me.InternalModel.SaveExportSources()
        Pelvera.XPlica.TaskManagerBase.RunTaskNow = Me.InternalModel.RunNow
        Return True

    End Function

    Public Function DoNext() As Boolean Implements IWizardViewTransition.DoNext
        Return False

    End Function

#End Region ' IWizardViewTransition Implementation

End Class ' Class SummaryView
