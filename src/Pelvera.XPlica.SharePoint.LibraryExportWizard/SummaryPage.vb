Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica.SharePoint.Exporting

Public Class SummaryPage
    Inherits Pelvera.XPlica.SharePoint.LibraryExportWizard.WizardPage

#Region "Designer"
#Region "  Controls  "
    Private WithEvents mobjProcessStatusUpdater As SPProcessStatusUpdater
#End Region
#End Region


#Region " Public Methods/ Properties "

#Region "  Constructors  "

    Public Sub New(ByVal parent As Object)
        MyBase.New(parent)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

#Region " CanMoveBack "

    'Function :CanMoveBack 
    'Purpose :Specify whether the Back button will be enabled in the main form
    'would return true by default 
    Public Overrides Function CanMoveBack() As Boolean
        Return True
    End Function

#End Region

#Region "  CanMoveNext  "

    'Function  :CanMoveNext 
    'Purpose   :Specify whether the Next/Finish button will be enabled in the main form
    'This function should return true by default

    Public Overrides Function CanMoveNext() As Boolean
        Return False
    End Function

#End Region

#Region "  Initialize  "

    'Function :Initialization for the view would be done here
    Public Overrides Sub Initialize()

        ' Drops every row but the header so each visit fills the summary from scratch.
        GrdDetails.Rows = 1

        ' The grid is filled in the ProcessStart handler below, which is wired through this
        ' WithEvents field, so the field has to be set before StartProcess.
        mobjProcessStatusUpdater = New SPProcessStatusUpdater(False)
        mobjProcessStatusUpdater.StartProcess(Me, "Initialize", Nothing)

        ' Clearing the field unhooks the ProcessStart handler from this page.
        mobjProcessStatusUpdater = Nothing
    End Sub


#End Region

#End Region

#Region " Private Methods "

    Private Sub GrdDetails_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdDetails.AfterUserResize
        ' Refits every column, 0 through Cols - 1, after the user resizes a row or column.
        GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
    End Sub

    Private Sub mobjProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles mobjProcessStatusUpdater.ProcessStart

        ExportManager.InitializeGrid(GrdDetails, True, True)

        Dim nRowId As Integer = CInt(ExportManager.GetRowsRequired(ExportSettings, 3))

        ' Row 1 is the first row below the header row.
        ExportManager.FillData(ExportSettings, GrdDetails, True, mobjProcessStatusUpdater, 1, nRowId)
    End Sub
#End Region
End Class
