Imports AxVSFlex7U

''' <summary>
''' An activity page that shows its log in a grid filling the page.
''' </summary>
Public Class ActivityGridPageView
    Inherits ActivityPageView

    Private _contentGrid As AxVSFlexGrid

#Region " Constructor "

    Public Sub New(ByVal pageViewName As String)
        MyBase.New(pageViewName)
        InitializeGrid()
    End Sub

    Private Sub InitializeGrid()
        _contentGrid = New AxVSFlexGrid
        CType(_contentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_contentGrid
        '
        _contentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        _contentGrid.Location = New System.Drawing.Point(0, 0)
        _contentGrid.Name = "ContentGrid"
        _contentGrid.Size = Me.ClientSize
        _contentGrid.TabIndex = 0
        ' One header row and no fixed column; the activity viewer sets the columns of each
        ' load.
        _contentGrid.Rows = 1
        _contentGrid.Cols = 1
        _contentGrid.FixedRows = 1
        _contentGrid.FixedCols = 0
        Me.Controls.Add(_contentGrid)
        CType(_contentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

#End Region

    ''' <summary>
    ''' The grid of the page.
    ''' </summary>
    Public ReadOnly Property ContentGrid() As AxVSFlexGrid
        Get
            Return _contentGrid
        End Get
    End Property

End Class
