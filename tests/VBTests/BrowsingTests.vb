Imports System.Collections
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Browsing
Imports Xunit

' Part 003's browsing controls on a copy of the stand-in's sample farm (stubs/SharePoint/SampleFarm):
' virtual server http://localhost:47101/ (ready) holds the site "Team Site" with the web "Projects",
' the libraries "Shared Documents" (folders Reports/2024) and "Pictures", a web part gallery and a
' task list; http://localhost:47102/ is not extended. The farm folder is named by an environment
' variable, so these tests run alone.
<Collection("Process-wide state")>
Public Class BrowsingTests
    Inherits FormScript
    Implements IDisposable

    Private Shared ReadOnly SharedDocumentsId As New Guid("1b1d0000-0000-4000-8000-000000000001")

    Private ReadOnly farm As String = Path.Combine(Path.GetTempPath(), "BrowsingTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly previousFarm As String = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM")
    Private ReadOnly previousLog As IErrorLogWriter = ErrorLogger.ActiveErrorLogWriter
    Private ReadOnly log As New RecordingLog()
    Private ReadOnly activator As New WindowActivator()
    Private ReadOnly host As New Form()

    Public Sub New()
        ' CodeBase, not Location: the runner may run a shadow copy of the assembly.
        Dim dir As String = Path.GetDirectoryName(New Uri(GetType(BrowsingTests).Assembly.CodeBase).LocalPath)
        Do Until Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"))
            dir = Path.GetDirectoryName(dir)
        Loop
        CopyFolder(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), farm)
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", farm)
        ErrorLogger.ActiveErrorLogWriter = log
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Dispose()
        activator.Dispose()
        ErrorLogger.ActiveErrorLogWriter = previousLog
        Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm)
        Directory.Delete(farm, True)
    End Sub

    ''' <summary>A tree and its list view on a shown form, as 007's SourceEntryDialog holds them.</summary>
    Private Function ShowExplorer(ByVal showByTitle As Boolean) As SPTreeView
        Dim tree As New SPTreeView()
        Dim list As New SPListView()
        tree.Dock = DockStyle.Left
        list.Dock = DockStyle.Fill
        host.Controls.Add(list)
        host.Controls.Add(tree)
        tree.ShowByTitle = showByTitle
        tree.SubView = list
        host.Show()
        tree.Load()
        Return tree
    End Function

    ''' <summary>Selects the child with this text, which reads it from the farm.</summary>
    Private Shared Function SelectChild(ByVal tree As SPTreeView, ByVal parent As TreeNode, ByVal text As String) As SPTreeNode
        Dim child As SPTreeNode = CType(parent.Nodes.Cast(Of TreeNode)().SingleOrDefault(Function(n) n.Text = text), SPTreeNode)
        Assert.True(child IsNot Nothing, "'" & text & "' is not among " & String.Join(", ", ChildTexts(parent)))
        tree.SelectedNode = child
        Return child
    End Function

    Private Shared Function ChildTexts(ByVal node As TreeNode) As String()
        Return node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(t) t).ToArray()
    End Function

    ''' <summary>The list view's rows as "name|type", sorted.</summary>
    Private Shared Function Rows(ByVal tree As SPTreeView) As String()
        Return tree.SubView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text).OrderBy(Function(t) t).ToArray()
    End Function

    <Fact>
    Public Sub TreeAndListBrowseTheFarmDownToTheFilesOfAFolder()
        Dim tree As SPTreeView = ShowExplorer(True)
        tree.SelectedNode = tree.Nodes(0)

        Dim server As SPTreeNode = SelectChild(tree, tree.Nodes(0), "http://localhost:47101/")
        Dim site As SPTreeNode = SelectChild(tree, server, "Team Site")
        Dim library As SPTreeNode = SelectChild(tree, site, "Shared Documents")
        Dim folder As SPTreeNode = SelectChild(tree, library, "Reports")

        Assert.Equal(New String() {"2024|Folder", "Summary.txt|File"}, Rows(tree))
        Assert.Equal("http://localhost:47101/Shared Documents/Reports", folder.Url)

        ' A key other than F5 reaches the tree's KeyUp subscribers once.
        Dim keyUps As Integer = 0
        AddHandler tree.KeyUp, Sub(sender, e) keyUps += 1
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New KeyEventArgs(Keys.Down)})
        Assert.Equal(1, keyUps)
        Assert.Empty(log.Entries)
    End Sub

    <Fact>
    Public Sub ByNameSitesAndWebsShowTheirNamesAndTheFilesAreTheSame()
        Dim tree As SPTreeView = ShowExplorer(False)
        tree.SelectedNode = tree.Nodes(0)

        Dim server As SPTreeNode = SelectChild(tree, tree.Nodes(0), "http://localhost:47101/")
        ' A top-level web has no name: its Url stands in.
        Dim site As SPTreeNode = SelectChild(tree, server, "http://localhost:47101")
        Dim web As SPTreeNode = SelectChild(tree, site, "Projects")
        ' Libraries keep their titles ("Specifications" lives in the folder "Specs").
        Dim library As SPTreeNode = SelectChild(tree, web, "Specifications")

        Assert.Equal(New String() {"design.txt|File"}, Rows(tree))
        Assert.Equal("http://localhost:47101/Projects/Specs", library.Url)
        Assert.Empty(log.Entries)
    End Sub

    <Fact>
    Public Sub SelectingANodeListsItsChildrenWithTheirKind()
        Dim tree As SPTreeView = ShowExplorer(True)
        tree.SelectedNode = tree.Nodes(0)
        ' Only the ready server is listed; the one not extended is left out.
        Assert.Equal(New String() {"http://localhost:47101/|Virtual Server"}, Rows(tree))

        Dim server As SPTreeNode = SelectChild(tree, tree.Nodes(0), "http://localhost:47101/")
        Dim site As SPTreeNode = SelectChild(tree, server, "Team Site")
        ' Document and picture libraries and sub-webs; no web part gallery, no task list.
        Assert.Equal(New String() {"Pictures|Library", "Projects|Web", "Shared Documents|Library"}, Rows(tree))

        ' Selecting the site again lists the children already read, without reading them again.
        tree.SelectedNode = server
        tree.SelectedNode = site
        Assert.Equal(New String() {"Pictures|Library", "Projects|Web", "Shared Documents|Library"}, Rows(tree))
    End Sub

    <Fact>
    Public Sub ALibraryListsItsFoldersAndFilesButNotItsFormsFolder()
        Dim tree As SPTreeView = ShowExplorer(True)
        tree.SelectedNode = tree.Nodes(0)
        Dim site As SPTreeNode = SelectChild(tree, SelectChild(tree, tree.Nodes(0), "http://localhost:47101/"), "Team Site")

        Dim library As SPTreeNode = SelectChild(tree, site, "Shared Documents")

        Assert.Equal(New String() {"Reports|Folder", "Welcome.txt|File"}, Rows(tree))
        Assert.Equal(New String() {"Reports"}, ChildTexts(library))
        Assert.Equal(SharedDocumentsId, library.Guid)
    End Sub

    <Fact>
    Public Sub AFolderWithoutSubFoldersHasNothingToExpandButListsItsFiles()
        Dim tree As SPTreeView = ShowExplorer(True)
        tree.SelectedNode = tree.Nodes(0)
        Dim site As SPTreeNode = SelectChild(tree, SelectChild(tree, tree.Nodes(0), "http://localhost:47101/"), "Team Site")
        Dim reports As SPTreeNode = SelectChild(tree, SelectChild(tree, site, "Shared Documents"), "Reports")

        Dim year As SPTreeNode = SelectChild(tree, reports, "2024")

        Assert.Equal(0, year.Nodes.Count)
        Assert.Equal(New String() {"q1.txt|File"}, Rows(tree))
        Assert.Equal("http://localhost:47101/Shared Documents/Reports/2024/q1.txt", CType(tree.SubView.Items(0).Tag, SPTreeNode).Url)
    End Sub

    <Fact>
    Public Sub ExpandingANodeThatIsNotSelectedFillsOnlyTheTree()
        Dim tree As SPTreeView = ShowExplorer(True)
        tree.SelectedNode = tree.Nodes(0)
        Dim server As SPTreeNode = CType(tree.Nodes(0).Nodes(0), SPTreeNode)

        server.Expand()

        Assert.Equal(New String() {"Team Site"}, ChildTexts(server))
        Assert.Equal(New String() {"http://localhost:47101/|Virtual Server"}, Rows(tree))
    End Sub

    <Fact>
    Public Sub BrowserDialogHandsBackThePickedLibrary()
        Using dialog As New SPBrowserDialog()
            dialog.BrowseFor = SPTreeNodeType.Library
            ' Picked and closed through OK, then read after ShowDialog, as its callers do.
            handlers("SPBrowserDialog") = Sub(form)
                                              Dim tree As SPTreeView = ShowBrowser(dialog)
                                              Dim server As SPTreeNode = SelectChild(tree, dialog.RootNode, "http://localhost:47101/")
                                              SelectChild(tree, SelectChild(tree, server, "Team Site"), "Shared Documents")
                                              Assert.True(OKButton(dialog).Enabled)
                                              Click(form, "cmdOK")
                                          End Sub
            Dim result As DialogResult
            Work(Sub() result = dialog.ShowDialog())

            Assert.Equal(DialogResult.OK, result)
            Assert.Equal("http://localhost:47101/Shared Documents", dialog.Url)
            Assert.Equal(SharedDocumentsId, dialog.Guid)
            Assert.Equal(SPTreeNodeType.Library, dialog.UrlType)
        End Using
    End Sub

    <Fact>
    Public Sub BrowserDialogAcceptsOnlyTheKindItBrowsesFor()
        Using dialog As New SPBrowserDialog()
            dialog.BrowseFor = SPTreeNodeType.Library
            Dim tree As SPTreeView = ShowBrowser(dialog)

            Dim site As SPTreeNode = SelectChild(tree, SelectChild(tree, dialog.RootNode, "http://localhost:47101/"), "Team Site")

            Assert.Equal(SPTreeNodeType.Site, dialog.UrlType)
            Assert.False(OKButton(dialog).Enabled)
            ' The dialog's tree has no list view, so it shows no files, only folders.
            Dim library As SPTreeNode = SelectChild(tree, site, "Shared Documents")
            library.Expand()
            Assert.Equal(New String() {"Reports"}, ChildTexts(library))
        End Using
    End Sub

    Private Shared Function OKButton(ByVal dialog As SPBrowserDialog) As Button
        Return dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK")
    End Function

    <Fact>
    Public Sub ProcessStatusUpdaterRunsTheWorkOnAnotherThreadBehindItsDialog()
        host.Show()
        Dim updater As New SPProcessStatusUpdater()
        Dim worker As Threading.Thread = Nothing
        Dim received As Object = Nothing
        AddHandler updater.ProcessStart,
            Sub(sender As Object, e As ProcessStartEventArgs)
                worker = Threading.Thread.CurrentThread
                received = e.ProcessStartInfo
                updater.OnProcessStatusUpdate("Half way", 50)
            End Sub

        updater.StartProcess(host, "work", "start info")

        ' StartProcess returns once the handler is done, and its dialog is gone again.
        Assert.Equal("start info", received)
        Assert.NotSame(Threading.Thread.CurrentThread, worker)
        Assert.Null(updater.UpdaterUI)
    End Sub

    ''' <summary>
    ''' Xvfb runs no window manager, so no window is ever activated, and the forms that start their
    ''' work when first activated (SPProcessStatusDialog, SPBrowserDialog) would wait for ever. This
    ''' timer on the test's thread plays the window manager: it activates each form once it shows.
    ''' The activation is posted, so a modal dialog it opens does not hold up the timer.
    ''' </summary>
    Private NotInheritable Class WindowActivator
        Implements IDisposable

        Private ReadOnly timer As New System.Windows.Forms.Timer() With {.Interval = 20}
        Private ReadOnly seen As New HashSet(Of Form)

        Public Sub New()
            AddHandler timer.Tick, AddressOf ActivateNewForms
            timer.Start()
        End Sub

        Private Sub ActivateNewForms(ByVal sender As Object, ByVal e As EventArgs)
            For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If form.Visible AndAlso seen.Add(form) Then
                    Dim activate As MethodInfo = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)
                    form.BeginInvoke(New MethodInvoker(Sub() activate.Invoke(form, New Object() {EventArgs.Empty})))
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            timer.Dispose()
        End Sub
    End Class

    ''' <summary>Lets the forms run until the condition holds (at most ten seconds).</summary>
    Private Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>The dialog reads the virtual servers when it is first activated.</summary>
    Private Shared Function ShowBrowser(ByVal dialog As SPBrowserDialog) As SPTreeView
        If Not dialog.Visible Then dialog.Show()
        WaitUntil(Function() dialog.RootNode.Nodes.Count > 0 AndAlso CType(dialog.RootNode.Nodes(0), SPTreeNode).Type <> SPTreeNodeType.Search)
        Return dialog.Controls.OfType(Of SPTreeView)().Single()
    End Function

    ''' <summary>Keeps what the controls log, so a test can show that nothing went wrong.</summary>
    Private NotInheritable Class RecordingLog
        Implements IErrorLogWriter

        Public ReadOnly Entries As New List(Of String)

        Public Property ErrorLogPath As String Implements IErrorLogWriter.ErrorLogPath
        Public ReadOnly Property ErrorLogFile As String Implements IErrorLogWriter.ErrorLogFile
            Get
                Return ""
            End Get
        End Property
        Public Property ProductName As String = "BrowsingTests" Implements IErrorLogWriter.ProductName
        Public Property ProductLongName As String Implements IErrorLogWriter.ProductLongName
        Public Property Version As String Implements IErrorLogWriter.Version
        Public Property LogHeaders As ArrayList Implements IErrorLogWriter.LogHeaders

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorLineNo As String, ByVal errorNo As String, ByVal description As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, description)
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, String.Join(" ", errorMessages))
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ex As Exception) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, ex.Message)
        End Function

        Public Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal errorMessage As String) As Boolean Implements IErrorLogWriter.WriteToLog
            Return Add(moduleName, functionName, errorMessage)
        End Function

        Private Function Add(ByVal moduleName As String, ByVal functionName As String, ByVal message As String) As Boolean
            SyncLock Entries
                Entries.Add(moduleName & "." & functionName & ": " & message)
            End SyncLock
            Return True
        End Function
    End Class

End Class
