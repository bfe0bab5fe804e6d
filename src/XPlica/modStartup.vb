Imports System.IO
Imports Pelvera.XPlica
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Administration

''' <summary>
''' The program's start: error log, the data and SharePoint layers, the splash and the licence
''' gate, the settings database, then the main window.
''' </summary>
Public Module modStartup

    ''' <summary>The settings database, opened by relative path from the program's folder.</summary>
    Public Const GlobalSettingsFile As String = "XPlicaGlobalSettings.mdb"

    <STAThread()> Public Sub Main()
        Start(Environment.GetCommandLineArgs())
    End Sub

    ''' <summary>The start for the given command line, whose first entry is the program.</summary>
    Public Sub Start(ByVal args() As String)
        ' Settings, licence and readme files are all opened by relative path.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Application.EnableVisualStyles()

        Pelvera.Application.Data.Initializer.Initialize()
        Pelvera.SharePoint.Initializer.Initialize()
        CreateErrorLogWriter()

        ' XPlica.exe "<task name>" runs that task unattended, with no window, as a schedule does.
        If args.Length > 1 Then
            Try
                RunTaskUnattended(args(1))
            Finally
                CloseLayers()
            End Try
            Return
        End If

        Dim splash As New SplashScreen
        splash.LoadDetails()
        splash.Show()
        splash.Refresh()
        AddHandler TaskManagerBase.ProcessStatusUpdate, AddressOf splash.OnProcessStatusUpdate

        Try
            TaskManagerBase.OnProcessStatusUpdate("Checking the settings database...")
            CreateSettingsDatabase()
            RemoveHandler TaskManagerBase.ProcessStatusUpdate, AddressOf splash.OnProcessStatusUpdate
            splash.Close()

            ' The licence gate: without a valid licence the program ends when the dialog closes.
            Dim about As New AboutDialog(True)
            If about.ShowDialog() <> DialogResult.OK OrElse Not IsLicensed() Then
                Return
            End If

            Application.Run(New MainWindow)
        Finally
            splash.Dispose()
            CloseLayers()
        End Try
    End Sub

    Private Sub CloseLayers()
        ErrorLogger.CloseErrorLogWriter(ErrorLogger.ActiveErrorLogWriter)
        Pelvera.SharePoint.Initializer.Terminate()
        Pelvera.Application.Data.Initializer.Terminate()
    End Sub

    ''' <summary>Runs the named task through the runner of its type, the same run as the main window's.</summary>
    Private Sub RunTaskUnattended(ByVal taskName As String)
        Dim runner As ITaskRunner = MainWindow.GetTaskRunner(MainWindow.GetTaskType(taskName))

        If runner Is Nothing Then
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("modStartup", "RunTaskUnattended", taskName, "No task of this name or type can be run.")
        Else
            MainWindow.RunTask(runner, taskName)
        End If
    End Sub

    ''' <summary>The same test that turns AboutDialog's Close into Start.</summary>
    Private Function IsLicensed() As Boolean
        Return Not Common.Product.IsEvalPeriodExpired AndAlso _
               Not (Common.Product.LicenseType Is Nothing OrElse Common.Product.LicenseType.Trim = "")
    End Function

    ''' <summary>Writes the error log into Log/ of the program's folder.</summary>
    Private Sub CreateErrorLogWriter()
        Dim writer As IErrorLogWriter = ErrorLogger.CreateErrorLogWriter()
        Dim headers As New ArrayList

        writer.ProductName = Common.Product.ShortName
        writer.ProductLongName = Common.Product.FullName
        writer.Version = Common.Product.Version
        headers.Add(New LogHeader("SharePoint Type", VirtualServer.SPType))
        headers.Add(New LogHeader("SharePoint Version", VirtualServer.SPVersion))
        headers.Add(New LogHeader("SharePoint Server Language", VirtualServer.SPServerLanguage))
        writer.LogHeaders = headers
        ' Setting the path creates the log file, so it comes last, when the header is known.
        writer.ErrorLogPath = Path.Combine(Directory.GetCurrentDirectory(), "Log")
    End Sub

    ''' <summary>
    ''' Creates the settings database and its tables when they are missing: the parts' own tables
    ''' through their PersistanceStorage, and the TaskHistory table of the runs.
    ''' </summary>
    Public Sub CreateSettingsDatabase()
        ' The SharePoint part creates the Tasks table that the file-system part's tables refer to.
        Dim storage As IPersistanceStorage = New Pelvera.XPlica.SharePoint.LibraryExportWizard.PersistanceStorage
        storage.CreatePersistance()
        storage = New Pelvera.XPlica.FileSystem.LibraryExportWizard.PersistanceStorage(GlobalSettingsFile)
        storage.CreatePersistance()

        Dim connection As New AdoConnection(GlobalSettingsFile)
        connection.Open()
        Try
            If Not connection.IsTableExists("TaskHistory") Then
                connection.Execute("CREATE TABLE TaskHistory ([Task Name] TEXT(255) NOT NULL, [Start Time] DATETIME NOT NULL, " & _
                                   "[End Time] DATETIME, [Remarks] MEMO, [Activity Log Path] MEMO, [Unread] YESNO, [Unlock] YESNO)")
            End If
        Finally
            connection.Close()
        End Try
    End Sub

End Module
