Partial Class SPTreeView
    Inherits System.Windows.Forms.TreeView

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.components Is Nothing Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Private WithEvents SPTreeViewImageList As System.Windows.Forms.ImageList
    Private WithEvents SPTreeViewToolTip As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SPTreeView))
        Me.SPTreeViewImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SPTreeViewToolTip = New System.Windows.Forms.ToolTip(Me.components)
        '
        'SPTreeViewImageList
        '
        Me.SPTreeViewImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.SPTreeViewImageList.ImageStream = CType(resources.GetObject("SPTreeViewImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SPTreeViewImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'SPTreeView
        '
        Me.HideSelection = False
        Me.ImageIndex = 0
        Me.ImageList = Me.SPTreeViewImageList
        Me.SelectedImageIndex = 0
        Me.ShowLines = False
        Me.Size = New System.Drawing.Size(232, 268)
        Me.Sorted = True
    End Sub

End Class
