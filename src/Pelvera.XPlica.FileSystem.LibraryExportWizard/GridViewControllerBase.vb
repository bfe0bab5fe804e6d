' Defines the contracts shared by the export wizard's pages and the base controller that each grid
' page derives from. A controller is given its View and Model, then Initialize configures the flex
' grid. Subclasses override GetExportSource, OnAdd, OnRemove, Apply and DoDataExchange, and
' inherit the empty or default versions here. Save passes the view's dirty state on to its
' navigator. The class also serves as an IMetadataTracker: a caller sets ActionResult, ColumnName
' and MetadataRemarks, then calls TrackMetadata, which reads those fields to decide whether to
' show a message.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports AxVSFlex7U
Imports Microsoft.VisualC
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard.Dialogs

''' <summary>
''' Values are distinct bits so they combine with Or; LoadListLevel Or IncludeListColumns gives 1 Or
''' 4 = 5, keeping both flags.
''' </summary>
Public Enum LoadStyleType
    None = 0
    LoadListLevel = 1
    LoadListItemLevel = 2
    IncludeListColumns = 4
    IncludeListSettings = 8
    IncludeTaskSettings = 16
End Enum

Public Interface IWizardViewTransition

    Function DoBack() As Boolean

    Function DoNext() As Boolean

    Function DoFinish() As Boolean

    Function DoCancel() As Boolean

    ReadOnly Property SupportsCancel() As Boolean

    ReadOnly Property SupportsFinish() As Boolean
End Interface

''' <summary>
''' Implemented by the wizard host; the base controller's Save writes IsDirty here so the host
''' learns that a page changed.
''' </summary>
Public Interface INavigator

    Property IsDirty() As Boolean

    Sub SetButtonVisibility(ByVal view As IWizardViewTransition)

    ReadOnly Property CalledByButtonVisibilityRequest() As Boolean
End Interface

Public Interface IView
    ReadOnly Property ViewName() As String

    ReadOnly Property BannerText() As String

    ReadOnly Property SmallBannerText() As String

    Property Navigator() As INavigator

    Sub Initialize()

    Sub Load()

    Sub Save()

    Sub Activate()

    Sub Deactivate()

    Property IsDirty() As Boolean
End Interface

''' <summary>
''' Contract a view uses to drive its grid page; Model and View are write-only, so the controller
''' only receives them and never hands them back.
''' </summary>
Public Interface IGridViewController
    Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object

    Function Load() As Boolean

    Function Save() As Boolean

    Function GetExportSourceHeader(ByVal expSource As Object) As String

    Function GetExportSource(ByVal expSource As Object) As String

    Sub OnAdd(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub OnEdit(ByVal sender As Object, ByVal e As System.EventArgs)

    Sub OnRemove(ByVal sender As Object, ByVal e As System.EventArgs)

    ReadOnly Property LoadStyle() As LoadStyleType

    WriteOnly Property View() As IView

    WriteOnly Property Model() As WizardModel

    Property OptionBox() As Boolean

    ReadOnly Property OptionBoxText() As String

    ReadOnly Property CanAdd() As Boolean

    ReadOnly Property CanEdit() As Boolean

    ReadOnly Property CanRemove() As Boolean

    ReadOnly Property SupportsOption() As Boolean
End Interface

''' <summary>
''' Apply takes its argument ByRef so an implementation working on a boxed structure can assign the
''' changed copy back to the caller.
''' </summary>
Public Interface IApplier
    Sub Apply(ByRef expSource As Object)
End Interface

Public Interface IAppliable
    WriteOnly Property ApplyToDialog() As ApplyOptionDialog
End Interface

''' <summary>
''' In the subclasses, toDialog True pushes cached values into the dialog and False reads them back.
''' </summary>
Public Interface IDataExchange
    Sub DoDataExchange(ByVal toDialog As Boolean)
End Interface

Partial Public Class GridViewControllerBase
    Implements IGridViewController
    Implements IApplier, IDataExchange
    Implements IMetadataTracker

    Protected _view As IView
    Protected _contentGrid As AxVSFlex7U.AxVSFlexGrid
    Protected _model As WizardModel
    Private _optionBox As Boolean
    ''' <summary>
    ''' Used only when a subclass never sets LoadStyle; DestinationInfoController,
    ''' MetadataInfoController and SourceInfoController each assign it in Initialize.
    ''' </summary>
    Protected _loadStyle As LoadStyleType = LoadStyleType.LoadListItemLevel

    ''' <summary>
    ''' Cached list entry that the subclasses' DoDataExchange fills from the edit dialog and their
    ''' Apply copies onto other list entries.
    ''' </summary>
    Protected _libSourceList As LibrarySourceList
    Protected _libSource As LibrarySourceListItem
    Protected _applyToDialog As ApplyOptionDialog
    ''' <summary>
    ''' _actionResult, _columnName and _metadataRemarks are written through the IMetadataTracker
    ''' setters and read by TrackMetadata; _actionName is only stored.
    ''' </summary>
    Protected _actionName As String
    Protected _actionResult As Integer
    Protected _columnName As String
    Protected _metadataRemarks As String
    ''' <summary>
    ''' Maps column names to display text for TrackMetadata; while it is Nothing, the raw column
    ''' name is shown instead.
    ''' </summary>
    Private _selectedMetadataColumnsTable As Hashtable

    ''' <summary>
    ''' Pairs a library URL with the column set chosen for it; the constructor sets both fields.
    ''' </summary>
    Private Structure MetadataColumnSearchNode
        Public LibraryUrl As String
        Public MetadataColumns As Exporting.MetadataColumnType

        Sub New(ByVal libraryUrl As String, ByVal metadataColumns As Exporting.MetadataColumnType)
            Me.LibraryUrl = libraryUrl
            Me.MetadataColumns = metadataColumns
        End Sub
    End Structure

    Public WriteOnly Property View() As IView Implements IGridViewController.View
        Set(ByVal Value As IView)
            _view = Value
        End Set
    End Property

    Public WriteOnly Property ContentGrid() As AxVSFlex7U.AxVSFlexGrid
        Set(ByVal Value As AxVSFlex7U.AxVSFlexGrid)
            _contentGrid = Value
        End Set
    End Property

    Public WriteOnly Property Model() As WizardModel Implements IGridViewController.Model
        Set(ByVal Value As WizardModel)
            _model = Value
        End Set
    End Property

    Public Property OptionBox() As Boolean Implements IGridViewController.OptionBox
        Get
            Return _optionBox
        End Get
        Set(ByVal Value As Boolean)
            _optionBox = Value
        End Set
    End Property

    Public Overridable ReadOnly Property OptionBoxText() As String Implements IGridViewController.OptionBoxText
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Private explicit implementation. Callers going through IGridViewController can read the
    ''' style, while the public LoadStyle below is write-only, so subclasses set it and the view
    ''' reads it through the interface; both use _loadStyle.
    ''' </summary>
    Private ReadOnly Property IGridViewController_LoadStyle() As LoadStyleType Implements IGridViewController.LoadStyle
        Get
            Return _loadStyle
        End Get
    End Property

    Public WriteOnly Property LoadStyle() As LoadStyleType
        Set(ByVal Value As LoadStyleType)
            _loadStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' Rows = 0 empties the grid so subclasses can add their header as row 0. Spill merging lets
    ''' long text run into empty neighbouring cells, and the outline bar shows tree symbols for
    ''' grouped rows.
    ''' </summary>
    Public Overridable Function Initialize(ByVal contentGrid As AxVSFlexGrid) As Object Implements IGridViewController.Initialize

        _contentGrid = contentGrid
        _contentGrid.Rows = 0
        _contentGrid.FixedCols = 0
        _contentGrid.GridLines = VSFlex7U.GridStyleSettings.flexGridFlatVert
        _contentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
        _contentGrid.OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
        _contentGrid.BackColor = SystemColors.Window
        _contentGrid.BackColorAlternate = Color.WhiteSmoke

        AddHandler _contentGrid.BeforeCollapse, AddressOf Me.OnGridBeforeCollapse

    End Function

    Public Overridable Function Save() As Boolean Implements IGridViewController.Save
        ' Copies the view's flag as it is, so a clean page sets the navigator back to False; the
        ' view flag is then cleared so the same edits are not reported again.
        _view.Navigator.IsDirty = _view.IsDirty
        _view.IsDirty = False

        Return True
    End Function

    Public Overridable Function GetExportSourceHeader(ByVal expSource As Object) As String Implements IGridViewController.GetExportSourceHeader
        Return String.Empty
    End Function

    Public Overridable Function GetExportSource(ByVal expSource As Object) As String Implements IGridViewController.GetExportSource
        Return String.Empty
    End Function

    Public Overridable ReadOnly Property CanAdd() As Boolean Implements IGridViewController.CanAdd
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Edit is the only action enabled by default; add, remove and the option box stay off unless a
    ''' subclass overrides them.
    ''' </summary>
    Public Overridable ReadOnly Property CanEdit() As Boolean Implements IGridViewController.CanEdit
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property CanRemove() As Boolean Implements IGridViewController.CanRemove
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsOption() As Boolean Implements IGridViewController.SupportsOption
        Get
            Return False
        End Get
    End Property

    Public Overridable Sub OnAdd(ByVal sender As Object, ByVal e As System.EventArgs) Implements IGridViewController.OnAdd

    End Sub

    Public Overridable Sub OnRemove(ByVal sender As Object, ByVal e As System.EventArgs) Implements IGridViewController.OnRemove

    End Sub

    Public Overridable Sub Apply(ByRef expSource As Object) Implements IApplier.Apply

    End Sub

    Public Property ApplyToDialog() As Pelvera.XPlica.FileSystem.LibraryExportWizard.Dialogs.ApplyOptionDialog
        Get
            Return _applyToDialog
        End Get
        Set(ByVal Value As ApplyOptionDialog)
            _applyToDialog = Value
        End Set
    End Property

    Public Overridable Sub DoDataExchange(ByVal toDialog As Boolean) Implements IDataExchange.DoDataExchange

    End Sub

    Public WriteOnly Property ActionName() As String Implements Exporting.IMetadataTracker.ActionName
        Set(ByVal Value As String)
            _actionName = Value
        End Set
    End Property

    Public WriteOnly Property ActionResult() As Integer Implements Exporting.IMetadataTracker.ActionResult
        Set(ByVal Value As Integer)
            _actionResult = Value
        End Set
    End Property

    Public WriteOnly Property ColumnName() As String Implements Exporting.IMetadataTracker.ColumnName
        Set(ByVal Value As String)
            _columnName = Value
        End Set
    End Property

    Public WriteOnly Property MetadataRemarks() As String Implements Exporting.IMetadataTracker.MetadataRemarks
        Set(ByVal Value As String)
            _metadataRemarks = Value
        End Set
    End Property

    Public Overridable Sub TrackMetadata() Implements Exporting.IMetadataTracker.TrackMetadata
        ' Only an ActionResult of -512 produces a message; any other value leaves TrackMetadata
        ' silent.
        If _actionResult = -512 Then
            ' Shows the mapped text when the table has the column: remarks "Skipped" with column
            ' "Col1" mapped to "Title" shows "Skipped - Title". Otherwise the raw column name
            ' follows the dash.
            If Not _selectedMetadataColumnsTable Is Nothing AndAlso _selectedMetadataColumnsTable.ContainsKey(_columnName) Then
                MessageBox.Show(_metadataRemarks & " - " & _selectedMetadataColumnsTable.Item(_columnName), "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(_metadataRemarks & " - " & _columnName, "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

End Class
