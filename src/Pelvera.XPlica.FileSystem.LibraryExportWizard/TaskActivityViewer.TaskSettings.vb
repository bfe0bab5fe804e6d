Imports Pelvera.Application
Imports Pelvera.Application.Logging

Partial Public Class TaskActivityViewer

    ''' <summary>
    ''' Shows the task's settings as the run used them: the snapshot that RunTask saved into the
    ''' activity database, read back into a model and listed by a SummaryViewController.
    ''' </summary>
    Private Sub LoadTaskSettings()
        ' A missing or unset file adds one message row, spilled across the empty columns, and
        ' skips the load.
        If ActivityLogBaseFile Is Nothing OrElse Not System.IO.File.Exists(ActivityLogBaseFile) Then
            settingsActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogBaseFile))
            settingsActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
            Exit Sub
        End If

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            processStatusUpdater.OnProcessStatusUpdate("Loading task settings...")
            ' A new Model and Controller replace the ones made in Initialize, so this page reads
            ' the file as it is when loaded.
            Model = New WizardModel(ActivityLogBaseFile)
            Model.ExportTaskName = TaskName
            Model.LoadExportSources()

            Controller = New SummaryViewController
            Controller.Model = Model
            Controller.Initialize(settingsActivityView.ContentGrid)
            Grid.SetColAlignmentContentGrid(settingsActivityView.ContentGrid)
            Controller.SetProcessStatusUpdater(processStatusUpdater, 0, 1)
            ' A Boolean is copied by value, so this passes only the flag as it is now; a later
            ' CancelLoad still reaches this load because it sets this new Controller's own flag.
            Controller.CancelLoad = _cancelLoad
            Controller.Load()
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskActivityViewer", "LoadTaskSettings", ex)
        Finally
            ' This runs after a logged exception too, so the wait cursor never stays on.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

End Class
