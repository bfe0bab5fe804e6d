' Wizard page that lists export rows in a grid and lets the user choose, per row, between
' exporting all versions or only the latest. Initialize fills the grid through ExportManager. The
' action button opens frmVersionSettings for the current row and pre-sets its option from
' ExportSettings. On OK with changes, it writes the choice back to ExportSettings and grid column
' 2 for each row in ApplyToRows, and marks the page dirty.
Partial Public Class VersionSettings

    Inherits WizardPage


    Public Sub New(ByVal parent As Object)
        MyBase.New(parent)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Overrides Function CanMoveBack() As Boolean
        Return True
    End Function
    Public Overrides Function CanMoveNext() As Boolean
        Return True
    End Function
    Public Overrides Sub Initialize()
        ' The grid is rebuilt only when it has nothing past row 0 or HasDataChanged is set;
        ' otherwise the existing rows and selection are kept.
        If GrdDetails.Rows < 2 Or HasDataChanged Then
            ExportManager.InitializeGrid(GrdDetails, True, False)
            ExportManager.FillData(Me.ExportSettings, GrdDetails, "Version")

            If GrdDetails.Rows > 1 Then GrdDetails.Row = 1
        End If
    End Sub

    Private Sub GrdDetails_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdDetails.AfterUserResize
        GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
    End Sub

    Private Sub ActionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActionButton.Click
        Dim lngRow As Integer
        With New frmVersionSettings
            .ApplyToRows = New Collection
            .ApplyToRows.Add(GrdDetails.Row)

            ' Columns 0 and 1 hold the item key and destination library key that locate this row's
            ' setting in ExportSettings.
            If Me.ExportSettings.Items(GrdDetails.TextMatrix(GrdDetails.Row, 0)).DestinationLibraries(GrdDetails.TextMatrix(GrdDetails.Row, 1)).ExportAllVersions Then
                .optVersionAll.Checked = True
            Else
                .optVersionCurrent.Checked = True
            End If

            .parentPage = Me
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                If .HasDataChanged Then
                    Me.IsDirty = True
                    ' Each row in ApplyToRows gets both the setting and its column 2 text, so the
                    ' grid and ExportSettings stay in step.
                    For Each lngRow In .ApplyToRows
                        Me.ExportSettings.Items(GrdDetails.TextMatrix(lngRow, 0)).DestinationLibraries(GrdDetails.TextMatrix(lngRow, 1)).ExportAllVersions = .optVersionAll.Checked
                        GrdDetails.TextMatrix(lngRow, 2) = IIf(.optVersionAll.Checked, "Export all versions", "Export latest version only")
                    Next
                    GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
                End If
            End If
            ' ShowDialog does not dispose the form when it closes, so it is released here after
            ' its option values are read.
            .Dispose()
        End With
    End Sub
End Class
