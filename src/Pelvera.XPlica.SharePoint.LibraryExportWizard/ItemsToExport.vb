' A wizard page shows the items chosen for export in a grid and lets the user add or change them
' through a dialog. Grid filling runs through an SPProcessStatusUpdater. Initialize and the Add
' handler each create one and start a process, and its ProcessStart handler resets the grid and
' fills it from ExportSettings. A grid with a single row holds no items, so Next stays disabled
' until a fill adds rows.
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica
Imports Pelvera.XPlica.SharePoint.Exporting
Public Class ItemsToExport
    Inherits Pelvera.XPlica.SharePoint.LibraryExportWizard.WizardPage

#Region "Designer"
#Region "  Events  "
    ''' <summary>
    ''' Carries the dialog's report of whether library items changed, and is raised only after the
    ''' grid has been refilled.
    ''' </summary>
    Public Event StatusChanged(ByVal HasLibraryItemsChanged As Boolean)
#End Region

#Region "  Controls  "
    ''' <summary>
    ''' Exists only while a fill runs; WithEvents routes its ProcessStart to the handler below, and
    ''' it is set back to Nothing once StartProcess returns.
    ''' </summary>
    Private WithEvents mobjProcessStatusUpdater As Pelvera.SharePoint.Browsing.SPProcessStatusUpdater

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
        ' True only when rows past the first exist, meaning at least one item was filled.
        Return GrdDetails.Rows > 1
    End Function


#End Region

#Region "  Initialize  "

    'Function :Initialization for the view would be done here

    Public Overrides Sub Initialize()
        ' Refilling is skipped when the grid already has item rows, so returning to this page
        ' keeps what is shown.
        If GrdDetails.Rows = 1 Then
            If ExportSettings.Items.Count > 0 Then
                mobjProcessStatusUpdater = New SPProcessStatusUpdater(False)
                mobjProcessStatusUpdater.StartProcess(Me, "Initialize", Nothing)

                mobjProcessStatusUpdater = Nothing

            Else
                ' With no items, the grid is only reset to its empty layout.
                ExportManager.InitializeGrid(GrdDetails, False, False)
            End If
        End If
    End Sub
#End Region
#End Region

#Region " Private Methods "
#Region " Add button click "
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click

        'Show the source form to add/edit items.
        Dim frm As New frmAddItems

        frm.ExportSettings = ExportSettings

        ' Nothing changes unless the dialog was confirmed and reports changed data.
        If frm.ShowDialog() = DialogResult.OK AndAlso frm.HasDataChanged = True Then

            IsDirty = True

            TaskManagerBase.OnProcessStatusUpdate("Loading items added for export...")
            Cursor.Current = Cursors.WaitCursor

            ' The page's settings are replaced by a clone of the dialog's, and the grid is then
            ' refilled from them.
            ExportSettings = CType(frm.ExportSettings.Clone(), Pelvera.XPlica.SharePoint.Exporting.ExportSettings)
            mobjProcessStatusUpdater = New SPProcessStatusUpdater(False)
            mobjProcessStatusUpdater.StartProcess(Me, "Initialize", Nothing)

            mobjProcessStatusUpdater = Nothing

            TaskManagerBase.OnProcessStatusUpdate("")
            Cursor.Current = Cursors.Default

            RaiseEvent StatusChanged(frm.HasLibraryItemsChanged)

        End If
        ' The dialog is disposed whether or not it was confirmed.
        frm.Dispose()
        frm = Nothing


    End Sub

#End Region

    Private Sub GrdDetails_AfterUserResize(ByVal sender As System.Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdDetails.AfterUserResize
        GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
    End Sub

    Private Sub mobjProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles mobjProcessStatusUpdater.ProcessStart

        ExportManager.InitializeGrid(GrdDetails, False, False)

        ' Rows needed for the current settings; FillData fills from row 1 up to this value.
        Dim nRowId As Integer = CInt(ExportManager.GetRowsRequired(ExportSettings, 2))

        ExportManager.FillData(ExportSettings, GrdDetails, False, mobjProcessStatusUpdater, 1, nRowId)

    End Sub

#End Region


End Class
