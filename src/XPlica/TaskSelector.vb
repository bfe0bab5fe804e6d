' Shows a dialog that lists export task kinds and exposes the chosen kind through TaskType. The
' constructor fills the list. The first activation selects the first row. Each selection change
' copies the row's tag into the stored kind and its second column into the description label. A
' double click closes the dialog with OK.
#Region "Imports declarations"
Imports Pelvera.XPlica
#End Region
Public Class TaskSelector : Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' This default is not one of the listed kinds and stays until a row tagged with a TaskType is
    ''' selected.
    ''' </summary>
    Private _taskType As Pelvera.XPlica.TaskType = TaskType.TreeViewPopulateTask
    Public Sub New()
        MyBase.new()
        InitializeComponent()
        LoadTaskType()
    End Sub
#Region "Properties"
    Public ReadOnly Property TaskType() As TaskType
        Get
            Return _taskType
        End Get
    End Property
#End Region
    Private Sub LoadTaskType()
        TaskView.Clear()
        Dim item As ListViewItem
        item = TaskView.Items.Add("Export to a SharePoint Library", 1)
        item.SubItems.Add("Exports library contents to another library in the same or different web site")
        item.Tag = TaskType.SharePoint
        item = TaskView.Items.Add("Export to File System", 0)
        item.SubItems.Add("Exports a library and its contents to local / network drive")
        item.Tag = TaskType.FileSystem
    End Sub
#Region "Event Handlers"
    Private Sub TaskView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskView.SelectedIndexChanged
        Dim item As ListViewItem = Nothing
        If TaskView.SelectedItems.Count > 0 Then item = TaskView.SelectedItems(0)
        If Not item Is Nothing Then
            ' A row without a TaskType tag leaves the stored kind unchanged.
            If Not item.Tag Is Nothing AndAlso TypeOf item.Tag Is TaskType Then
                _taskType = CType(item.Tag, TaskType)
            End If
            If item.SubItems.Count > 1 AndAlso Not item.SubItems(1) Is Nothing Then
                DescriptionLabel.Text = item.SubItems(1).Text
            End If
        End If
    End Sub
    Private Sub TaskSelector_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Static keeps the flag between activations, so returning to the dialog does not undo the
        ' user's selection.
        Static IsActivated As Boolean = False
        If Not IsActivated Then
            IsActivated = True
            ' Row 0 is the SharePoint entry, and selecting it raises SelectedIndexChanged, which
            ' fills the description label.
            TaskView.Items(0).Selected = True
        End If
    End Sub
#End Region
    Private Sub TaskView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskView.DoubleClick
        ' Setting DialogResult on a modally shown form closes it.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
