' Shows the wizard's opening page, where the user picks one of three export options: physical
' files, metadata, or both. The choice is stored in two Boolean model flags. Initialize selects a
' radio button from those flags. Any user click marks the view dirty. DoNext calls Save, which
' writes the flags back and passes the dirty state to the navigator.
Imports Pelvera.XPlica.FileSystem.Exporting

Public Class ExportOptionView
    Inherits FormView
    Implements IWizardViewTransition

    Public Sub New(ByVal viewName As String, ByVal navigator As INavigator)
        MyBase.New(viewName, "Welcome to Export Task Wizard (To File System)", "This wizard will help you manage export task settings. Select an export option below.", navigator)

        InitializeComponent()

    End Sub

    Public Overrides Sub Initialize()
        ' If neither flag is set, the metadata-only option is selected, so a later Save turns
        ' CreateMetadataFile on.
        If InternalModel.ExportPhysicalFile And InternalModel.CreateMetadataFile Then
            Me.optPhysicalAndMetadata.Checked = True
        ElseIf InternalModel.ExportPhysicalFile Then
            Me.optPhysicalOnly.Checked = True
        Else
            Me.optMetadataOnly.Checked = True
        End If
        ' Setting the options above marks the view dirty, so the flag is reset after loading.
        Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' Writes the chosen option back to the model, which the later views read.
    ''' </summary>
    Public Overrides Sub Save()
        ' Example: with metadata-only checked, ExportPhysicalFile becomes False and
        ' CreateMetadataFile True; with the combined option both become True.
        InternalModel.ExportPhysicalFile = Not Me.optMetadataOnly.Checked
        InternalModel.CreateMetadataFile = Not Me.optPhysicalOnly.Checked
        ' The change is handed to the navigator and the local flag cleared, so another Save
        ' without new clicks leaves the navigator untouched.
        If IsDirty Then
            Navigator.IsDirty = True
            IsDirty = False
        End If
    End Sub

    Public Function DoBack() As Boolean Implements IWizardViewTransition.DoBack
        ' Back and Finish both return False here, so this page only moves forward or cancels.
        Return False
    End Function

    Public Function DoCancel() As Boolean Implements IWizardViewTransition.DoCancel
        Return True
    End Function

    Public Function DoFinish() As Boolean Implements IWizardViewTransition.DoFinish
        Return False
    End Function

    Public Function DoNext() As Boolean Implements IWizardViewTransition.DoNext
        ' Saving before returning True puts the choice in the model before the next view reads it.
        Save()
        Return True
    End Function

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
    ''' Setting Checked in code also raises this, so Initialize resets the dirty flag afterwards.
    ''' </summary>
    Private Sub ExportOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPhysicalAndMetadata.CheckedChanged, optMetadataOnly.CheckedChanged, optPhysicalOnly.CheckedChanged
        Me.IsDirty = True
    End Sub

End Class
