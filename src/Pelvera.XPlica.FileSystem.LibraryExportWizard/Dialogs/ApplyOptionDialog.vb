' A dialog that shows a checklist of URLs in ContentView for the ExportSource and WizardModel the
' caller supplies, and fills that list when the caller calls LoadList. The OK button is kept
' enabled only while at least one entry is checked, and SelectedUrls exposes the collection the
' dialog holds.
Imports Pelvera.SharePoint.Administration
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica.FileSystem.Exporting

Namespace Dialogs
Public Class ApplyOptionDialog

    Inherits System.Windows.Forms.Form

#Region "Private members"


    Private _selectedUrls As New Collections.Specialized.StringCollection()
    Private _sourceEntry As ExportSource
    Private _model As WizardModel

#End Region
#Region "Control bound variables"
    ''' <summary>
    ''' While False, ContentView_ItemCheck leaves cmdOK.Enabled alone. It starts True, so check
    ''' changes made by the user recompute the button state.
    ''' </summary>
    Private IsCheckedByUser As Boolean = True
    ''' <summary>
    ''' Makes the work in OnActivated run on the first activation only.
    ''' </summary>
    Private isActivated As Boolean = False
#End Region
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The handlers are attached after InitializeComponent because the controls are created
        ' there.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
        AddHandler chkSelectAll.CheckedChanged, AddressOf chkSelectAll_CheckedChanged
    End Sub

#Region "Public Properties"

    Public ReadOnly Property IsLibraryUrl() As Boolean
        Get
            ' True when the entry points at the library itself rather than at an item inside it,
            ' that is, when its source URL equals its list URL.
            Return (_sourceEntry.ListUrl = _sourceEntry.SourceUrl)
        End Get
    End Property


    Public ReadOnly Property SelectedUrls() As Collections.Specialized.StringCollection
        Get

            Return _selectedUrls

        End Get
    End Property

    Public WriteOnly Property SourceEntry() As ExportSource
        Set(ByVal value As ExportSource)
            _sourceEntry = value
        End Set
    End Property

    Public WriteOnly Property Model() As WizardModel
        Set(ByVal Value As WizardModel)
            _model = Value
        End Set
    End Property

    Public Sub LoadList()
        LoadUrlList()
    End Sub


#End Region

#Region "Control Events"

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        ' Activated is raised every time the form regains focus, so scrolling to the first checked
        ' item happens only once.
        If (Not isActivated) Then
            isActivated = True
            Me.Refresh()
            If Me.cmdOK.Enabled = True AndAlso Me.ContentView.CheckedItems.Count > 0 Then
                Me.ContentView.CheckedItems.Item(0).EnsureVisible()
            End If
        End If

        MyBase.OnActivated(e)
    End Sub

    Private Sub ContentView_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ContentView.ItemCheck

        If (IsCheckedByUser) Then
            ' ItemCheck is raised before the check state changes, so CheckedItems.Count does not
            ' yet include the pending change and is adjusted here. For example, with one item
            ' checked and the user unchecking it, 1 - 1 = 0 and OK is disabled. An Indeterminate
            ' value leaves the count as it is.
            Dim selectedCount As Integer = Me.ContentView.CheckedItems.Count
            If e.NewValue = System.Windows.Forms.CheckState.Checked Then
                selectedCount = selectedCount + 1
            ElseIf e.NewValue = System.Windows.Forms.CheckState.Unchecked Then
                selectedCount = selectedCount - 1
            End If
            cmdOK.Enabled = Not (selectedCount = 0)
        End If

    End Sub

#End Region

End Class
End Namespace
