' Lets the user pick SharePoint folders or files and map each one to a destination library and
' folder for export. Each choice is checked by IsValidSelection and recorded by AddItem in two
' places. The first is the ExportSettings tree: source library, then destination library, then
' location, then item URLs. The second is an outline grid with hidden library rows, bold location
' rows and plain item rows. Long actions are started by name through an SPProcessStatusUpdater,
' and its ProcessStart handlers dispatch on that name. DoChangeDestination passes its choices to
' ChangeDestination through form fields, because the handler takes no arguments.
Imports Pelvera.Application
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.SharePoint.Exporting.ExportProcessHelper

Imports Microsoft.SharePoint
Imports Pelvera.SharePoint.Administration
Imports Pelvera.SharePoint.Browsing
Imports VSFlex7U

''' <summary>
''' Modal dialog: cmdOK sets DialogResult OK, and the edited settings and change flags are read back
''' through the public properties.
''' </summary>
Public Class frmAddItems
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Declarations "
    ''' <summary>
    ''' Caption used for every warning and information box in this form except the remove-all
    ''' confirmation.
    ''' </summary>
    Private Const mcstrMessageBoxTitle As String = "Select Items"

    ''' <summary>
    ''' Set on the first Activated event so that grid setup, item loading and tree loading run once,
    ''' not each time the form regains focus.
    ''' </summary>
    Private mblnIsActivated As Boolean

    ''' <summary>
    ''' Holds the object returned by Clone in the ExportSettings setter; all adds and removals in
    ''' this form change it.
    ''' </summary>
    Private mobjExportSettings As ExportSettings

    ''' <summary>
    ''' Set by the ProcessCancel handler and reset when an add starts; DoAddFromList checks it
    ''' before each selected item, so a cancel stops the batch between items, not within one.
    ''' </summary>
    Private mblnIsAdditionCancelled As Boolean
    'Indicates the source of selection in source treeview / listview
    ' 0 = No matching tree selection
    ' 1 = Selection in treeview
    ' 2 = Selection in listview
    Private mbySource As Byte

    ''' <summary>
    ''' Raised by any add, remove or destination change that alters the grid.
    ''' </summary>
    Private mblnHasDataChanged As Boolean
    ''' <summary>
    ''' Raised only when a source library setting or destination library entry is added or removed,
    ''' not when only locations or items change.
    ''' </summary>
    Private mblnHasLibraryItemsChanged As Boolean
    'Source & destination library url - used during change destination
    Private mstrSourceLibraryURL, mstrOldDestinationLibraryURL, mstrOldDestinationLocationURL, mstrNewDestinationLibraryURL, mstrNewDestinationLocationURL As String
    'Indicates whether to remove the items from its original location
    Private mblnIsRemoveSelection As Boolean
    ''' <summary>
    ''' Constructed with True in Activated and used only for adds, the one path where cancelling is
    ''' switched on.
    ''' </summary>
    Private WithEvents mobjSPProcessStatusUpdaterWithCancel As SPProcessStatusUpdater
    ''' <summary>
    ''' Used for the initial load and for destination changes; DoChangeDestination replaces it with
    ''' a new instance for each change.
    ''' </summary>
    Private WithEvents mobjSPProcessStatusUpdater As SPProcessStatusUpdater

    ''' <summary>
    ''' Row of the location chosen in DoChangeDestination; ChangeDestination may move it up to the
    ''' parent library row before removing that grid node.
    ''' </summary>
    Private mintRowToRemove As Integer

#End Region

#Region " Properties "

    ''' <summary>
    ''' Form edits go to the cloned instance, so the object passed in is not the one this form
    ''' changes.
    ''' </summary>
    Public Property ExportSettings() As ExportSettings
        Get
            Return mobjExportSettings
        End Get
        Set(ByVal Value As ExportSettings)
            mobjExportSettings = Value.Clone()

        End Set
    End Property

    Public ReadOnly Property HasDataChanged() As Boolean
        Get
            Return mblnHasDataChanged
        End Get
    End Property

    Public ReadOnly Property HasLibraryItemsChanged() As Boolean
        Get
            Return mblnHasLibraryItemsChanged
        End Get
    End Property

#End Region

#Region " Event handlers "

    ''' <summary>
    ''' One-time initialisation. The grid must exist before LoadItems fills it, and the trees load
    ''' after the grid so that saved items are shown first.
    ''' </summary>
    Private Sub frmAddItems_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If mblnIsActivated Then Exit Sub

        mblnIsActivated = True

        ' Called on every first activation, so GrdDetails is set up whether or not there are saved
        ' items to load.
        ExportManager.InitializeGrid(Me.GrdDetails, False, False)

        Me.Select()

        Me.Refresh()

        ' Both updaters are created here, before any StartProcess call; the cancelable one is what
        ' cmdAdd_Click depends on.
        mobjSPProcessStatusUpdaterWithCancel = New SPProcessStatusUpdater(True)
        mobjSPProcessStatusUpdater = New SPProcessStatusUpdater(False)

        Cursor.Current = Cursors.WaitCursor

        ' With no saved items the load step is skipped, and the grid keeps only its header row.
        If ExportSettings.Items.Count > 0 Then
            mobjSPProcessStatusUpdater.StartProcess(Me, "LoadItems", Nothing)
        End If

        Me.Refresh()

        tvSource.Load()
        tvDestination.Load()

        Cursor.Current = Cursors.Default

        ' Rows greater than 1 means the grid holds at least one row besides the header, so there
        ' is something to accept.
        Me.cmdOK.Enabled = (Me.GrdDetails.Rows > 1)
    End Sub

    ''' <summary>
    ''' Alt+R, Alt+E and Alt+D mirror the Remove, Remove All and Change buttons, and each works only
    ''' while its button is enabled. Any exception is logged and not rethrown.
    ''' </summary>
    Private Sub frmLibraryMaintenance_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            'Process Alt Key
            If e.Alt = True Then
                Select Case e.KeyCode
                    Case Keys.R
                        If Me.tlbrBtnRemove.Enabled Then Me.DoRemove()
                    Case Keys.E
                        If Me.tlbrBtnRemoveAll.Enabled Then Me.DoRemoveAll()
                    Case Keys.D
                        If Me.tlbrBtnChange.Enabled Then Me.DoChangeDestination()
                End Select
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' The name passed here is not checked; the ProcessStart handler of this updater always
        ' calls DoAdd.
        Me.mobjSPProcessStatusUpdaterWithCancel.StartProcess(Me, "DoAdd", Nothing)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub tlbrMiddle_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tlbrMiddle.ButtonClick
        ' Buttons are matched by caption text, so renaming a button's Text changes nothing here,
        ' but two buttons sharing a caption would both run the first matching case.
        Select Case e.Button.Text
            Case tlbrBtnRemove.Text
                DoRemove()
            Case tlbrBtnRemoveAll.Text
                DoRemoveAll()
            Case tlbrBtnChange.Text
                DoChangeDestination()
        End Select
    End Sub

    Private Sub tvDestination_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDestination.AfterSelect
        SetDestinationURL(e.Node)
    End Sub

    Private Sub tvDestination_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvDestination.Click
        ' Click also covers clicking the node that is already selected, which raises no
        ' AfterSelect, so the URL box is refilled after the user has edited it.
        If IsNothing(Me.tvDestination.SelectedNode) = False Then SetDestinationURL(Me.tvDestination.SelectedNode)
    End Sub

    Private Sub tvDestination_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDestination.AfterExpand
        ' Clears the status text set by BeforeExpand once the node's children have been
        ' enumerated.
        TaskManagerBase.OnProcessStatusUpdate("")
    End Sub

    Private Sub tvDestination_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvDestination.BeforeExpand
        ' The node is cast to SPTreeNode, so every node in this tree is expected to be of that
        ' type.
        TaskManagerBase.OnProcessStatusUpdate("Enumerating contents of " & CType(e.Node, SPTreeNode).Url)
    End Sub

    Private Sub tvSource_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSource.AfterSelect
        SetSourceURL(e.Node)
    End Sub

    Private Sub tvSource_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvSource.BeforeExpand
        TaskManagerBase.OnProcessStatusUpdate("Enumerating contents of " & CType(e.Node, SPTreeNode).Url)
    End Sub

    Private Sub tvSource_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvSource.AfterExpand
        TaskManagerBase.OnProcessStatusUpdate("")
    End Sub

    Private Sub tvSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSource.Click
        ' Same reselect handling as tvDestination_Click, for the source side.
        If IsNothing(Me.tvSource.SelectedNode) = False Then SetSourceURL(Me.tvSource.SelectedNode)
    End Sub

    ''' <summary>
    ''' Supplies three extra list columns; lvSource_BeforeFileAdd must add values in exactly this
    ''' order.
    ''' </summary>
    Private Sub lvSource_BeforeFilesLoad(ByVal sender As Object, ByVal e As BeforeFilesLoadEventArgs) Handles lvSource.BeforeFilesLoad
        Dim objColumnHeaderList As New ArrayList

        objColumnHeaderList.Add(New SPColumnHeader("File size (KB)", 100, Microsoft.SharePoint.SPFieldType.Number))
        objColumnHeaderList.Add(New SPColumnHeader("Modified date", 100, Microsoft.SharePoint.SPFieldType.DateTime))
        objColumnHeaderList.Add(New SPColumnHeader("Modified by", 100, Microsoft.SharePoint.SPFieldType.Text))

        e.ColumnHeaderList = objColumnHeaderList
    End Sub

    Private Sub lvSource_BeforeFileAdd(ByVal sender As Object, ByVal e As BeforeFileAddEventArgs) Handles lvSource.BeforeFileAdd
        Dim objColumnList As New ArrayList

        Try
            ' Size in kilobytes with two decimals: 1536 bytes gives 1.50, and 512 bytes gives .50
            ' because "#" prints no leading zero.
            objColumnList.Add(Format(e.File.Length / 1024, "#.00"))
            objColumnList.Add(e.File.TimeLastModified.ToLocalTime)
            ' The inner catch keeps the column count intact when the modifying user cannot be
            ' read, by adding an empty string instead.
            Try
                objColumnList.Add(e.File.ModifiedBy.LoginName)
            Catch ex As Exception
                objColumnList.Add("")
            End Try
        Catch exp As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("frmAddItems", "lvSource_BeforeFileAdd", exp.Message)
        Finally
            ' In Finally so the list always gets a column list, even a partial one after an error
            ' in the outer block.
            e.ColumnList = objColumnList
        End Try

    End Sub

    Private Sub lvSource_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSource.SelectedIndexChanged
        ' Copying the tree node's URL into the source box makes it match the selected node, so
        ' SetActiveControl picks the list view (source 2).
        If Me.lvSource.SelectedItems.Count > 0 Then Me.txtSourceURL.Text = CType(Me.tvSource.SelectedNode, SPTreeNode).Url
        SetActiveControl()
    End Sub

    Private Sub lvSource_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSource.GotFocus
        SetActiveControl()
    End Sub

    ''' <summary>
    ''' Cancel is switched off at start; DoAdd switches it on only around the list-view batch, since
    ''' the single-item paths cannot be interrupted.
    ''' </summary>
    Private Sub mobjSPProcessStatusUpdaterWithCancel_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles mobjSPProcessStatusUpdaterWithCancel.ProcessStart
        Me.mobjSPProcessStatusUpdaterWithCancel.OnProcessStatusUpdate("Adding...")
        mblnIsAdditionCancelled = False
        Me.mobjSPProcessStatusUpdaterWithCancel.CanCancel = False
        Call DoAdd()
    End Sub

    ''' <summary>
    ''' Only raises the flag; the running batch notices it at its next item.
    ''' </summary>
    Private Sub mobjSPProcessStatusUpdaterWithCancel_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles mobjSPProcessStatusUpdaterWithCancel.ProcessCancel
        mblnIsAdditionCancelled = True
        Me.mobjSPProcessStatusUpdaterWithCancel.CanCancel = False
    End Sub

    ''' <summary>
    ''' Dispatches on the name given to StartProcess: "LoadItems" from Activated and
    ''' "ChangeDestination" from DoChangeDestination.
    ''' </summary>
    Private Sub mobjSPProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles mobjSPProcessStatusUpdater.ProcessStart
        Dim intRowsRequired As Integer

        Select Case e.ProcessName
            Case "LoadItems"
                mobjSPProcessStatusUpdater.OnProcessStatusUpdate("Loading items added for export...")

                intRowsRequired = ExportManager.GetRowsRequired(ExportSettings, 2)

                ' Fills the grid from the settings using the row count just computed, reporting
                ' progress through the same updater.
                ExportManager.FillDataForEditing(ExportSettings, Me.GrdDetails, mobjSPProcessStatusUpdater, 1, intRowsRequired)

                'Set one record as selected so that remove fucntionality is available
                Me.GrdDetails.Row = 2
                Me.tlbrBtnRemove.Enabled = True
                Me.tlbrBtnRemoveAll.Enabled = True

                'Reset the text to empty
                mobjSPProcessStatusUpdater.OnProcessStatusUpdate("")
            ' Runs on the updater created in DoChangeDestination; the old and new destinations
            ' come from form fields, not event arguments.
            Case "ChangeDestination"
                Call ChangeDestination()
        End Select
    End Sub

    Private Sub GrdDetails_AfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent) Handles GrdDetails.AfterUserResize
        ' Re-fits every column after any manual resize, so the user's width is replaced by the
        ' content width.
        Me.GrdDetails.AutoSize(0, Me.GrdDetails.Cols - 1)
    End Sub

    Private Sub GrdDetails_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrdDetails.RowColChange
        ' Change Destination applies only to location rows, which are subtotal rows at outline
        ' level 1; library rows are level 0 and item rows are not subtotals.
        Me.tlbrBtnChange.Enabled = (Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) = True AndAlso Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Row) = 1)
    End Sub

    Private Sub txtSourceURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSourceURL.TextChanged
        SetActiveControl()
    End Sub
#End Region

#Region " Functions & subs - misc. "

    'Purpose: Gets the SharePoint list object for a URL 
    Public Function GetListForURL(ByVal URL As String, ByRef LibraryURL As String, ByRef LocationPath As String) As SPList
        ' Resolves a URL into its list, the library URL, and the path inside the library. For
        ' example, web W with root folder "Docs" and URL W & "/Docs/A/b.doc" gives LibraryURL W &
        ' "/Docs" and LocationPath "/A/b.doc". Exceptions from the controller propagate; callers
        ' catch them as an invalid URL.
        Dim objController As LibraryExportController

        objController = New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
        objController.SourceUrl = URL
        objController.OpenSourceConnection()
        GetListForURL = objController.SourceList
        objController.CloseSourceConnection()
        objController = Nothing

        LibraryURL = GetListForURL.ParentWeb.Url & "/" & GetListForURL.RootFolder.Url
        ' Cuts by character count, so it relies on URL beginning with LibraryURL; any remainder,
        ' including an empty string or "/", is the location.
        LocationPath = Mid(URL, Len(LibraryURL) + 1)

        'Check validity of the folder / file URL
        If ((LocationPath = "") = False) And ((LocationPath = "/") = False) Then
            Dim objFolder As SPFolder
            Dim objFile As SPFile

            ' A folder is tried first; the path is rebuilt from the server's ServerRelativeUrl so
            ' that it takes the server's spelling.
            objFolder = GetListForURL.ParentWeb.GetFolder(GetListForURL.RootFolder.ServerRelativeUrl & LocationPath)

            If objFolder.Exists Then
                'Folder exists 
                LocationPath = Mid(objFolder.ServerRelativeUrl, Len(GetListForURL.RootFolder.ServerRelativeUrl) + 1)
            Else
                ' If neither a folder nor a file exists, LocationPath is left exactly as cut from
                ' the URL.
                objFile = GetListForURL.ParentWeb.GetFile(GetListForURL.RootFolder.ServerRelativeUrl & LocationPath)
                'file exists 
                If objFile.Exists Then
                    LocationPath = Mid(objFile.ServerRelativeUrl, Len(GetListForURL.RootFolder.ServerRelativeUrl) + 1)
                End If
            End If
        End If

    End Function


    'Purpose: Checks if the destination library / folder location URL entered exists, returns the appropriate
    '         destination list, library's URL and the destination location
    '           Case 1: Returns Destination library and destinational location existing and its URL
    '           Case 2: If wrong destination URL is entered, shows appropriate message to user
    '           Case 3: If destination URL entered was blank, shows appropriate message to user
    Public Function GetDestinationList(ByRef LibraryURL As String, ByRef LocationPath As String) As SPList
        Dim objDestinationList As SPList
        Dim strDestinationURL As String
        Dim objDestinationNode As SPTreeNode

        ' Validates in three stages: the box must not be empty, a matching tree node must be a
        ' library or folder, and the URL must resolve to a list with a library URL. Each failure
        ' shows its own message and returns Nothing.
        If Me.txtDestinationURL.Text = "" Then
            MessageBox.Show(Me, "No valid destination location specified." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a valid SharePoint library or folder URL.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        Else
            strDestinationURL = Me.txtDestinationURL.Text
        End If

        If IsNothing(Me.tvDestination.SelectedNode) = False Then
            objDestinationNode = Me.tvDestination.SelectedNode
            ' The tree check applies only when the lower-cased box text equals the selected node's
            ' URL; otherwise the typed URL is trusted to GetListForURL.
            If LCase(strDestinationURL) = objDestinationNode.Url Then
                If ((objDestinationNode.Type = SPTreeNodeType.Library) = False) And ((objDestinationNode.Type = SPTreeNodeType.Folder) = False) Then
                    MessageBox.Show(Me, "Items cannot be added to this level." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a valid SharePoint library or folder.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return Nothing
                End If
            End If
        End If

        Try
            objDestinationList = GetListForURL(strDestinationURL, LibraryURL, LocationPath)
        Catch exp As Exception
            MessageBox.Show(Me, "The destination URL is invalid." & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid library / folder URL that exists in a SharePoint.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtDestinationURL.Focus()
            Return Nothing
        End Try

        If LibraryURL = "" Then
            MessageBox.Show(Me, "Items cannot be added to this level." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a valid SharePoint library or folder.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If

        ' Rewrites the box to the resolved form, so later IsValidSelection calls that read
        ' txtDestinationURL.Text compare against the resolved URL.
        Me.txtDestinationURL.Text = LibraryURL & LocationPath

        Return objDestinationList
    End Function

    'Purpose: Applies the business logic rules for adding the items for export
    'Check 1 - Source and destination items (library/ folder/ file) should not be same
    Private Function IsValidSelection(ByVal SourceURL As String, _
                                      ByVal ItemName As String, _
                                      ByVal DestinationLocation As String, _
                                      ByVal IsItemAFile As Boolean, _
                                      ByRef ErrorMessage As String) As Boolean

        ' All comparisons are case-insensitive because all three inputs are lower-cased. The
        ' lower-cased ItemName also appears in the error text.
        SourceURL = LCase(SourceURL)
        ItemName = LCase(ItemName)
        DestinationLocation = LCase(DestinationLocation)

        ' SourceURL is the container of the item, so this rejects adding into the same place,
        ' whatever is being added.
        If SourceURL = DestinationLocation Then
            If ItemName = "" Then
                ErrorMessage = "Cannot add items to itself." & ControlChars.CrLf & ControlChars.CrLf & "Ensure that source and destination locations are different."
            Else
                ErrorMessage = "Cannot add '" & ItemName & "' to itself." & ControlChars.CrLf & ControlChars.CrLf & "Ensure that source and destination items are different."
            End If
            Return False
        Else
            'Source and destination are different
            If IsItemAFile Then
                Return True
            ElseIf ItemName = "" Then
                'Folder range selection
                Return True
            Else
                'Check if folder to folder copy and same
                If SourceURL & "/" & ItemName = DestinationLocation Then
                    ErrorMessage = "Cannot add '" & ItemName & "' as source and destination folder are same." & ControlChars.CrLf & ControlChars.CrLf & "Ensure that source and destination folders are different."
                    Return False
                ElseIf DestinationLocation.StartsWith(SourceURL & "/" & ItemName & "/") Then
                    ErrorMessage = "Cannot add '" & ItemName & "' as destination folder is a sub-folder of the source folder." & ControlChars.CrLf & ControlChars.CrLf & "Ensure that destination folder is not a sub-folder of the source folder."
                    Return False
                Else
                    Return True
                End If
            End If
        End If

    End Function
#End Region

#Region " Add "

    Private Sub DoAdd()
        Try
            ' An empty source box is rejected before dispatch; mbySource, kept by
            ' SetActiveControl, decides between typed URL, tree node and list selection.
            If Me.txtSourceURL.Text = "" Then
                MessageBox.Show(Me, "No source URL specified." & ControlChars.CrLf & ControlChars.CrLf & "Enter / select a folder or file from the source.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtSourceURL.Focus()
                Exit Sub
            End If
            Select Case mbySource
                Case 0
                    'URL entered in the text box
                    DoAddFromText()
                Case 1
                    'Selection in treeview
                    DoAddFromTree()
                Case 2
                    'Selection in listview
                    Me.mobjSPProcessStatusUpdaterWithCancel.CanCancel = True
                    DoAddFromList()
                    Me.mobjSPProcessStatusUpdaterWithCancel.CanCancel = False
            End Select
        Catch exp As Exception
            ' Errors from any add path are logged with the source text and not shown; the grid
            ' sizing below still runs.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, Me.txtSourceURL.Text)
        End Try
        ' Re-fits the columns and scrolls the current row into view, since AddItem makes the new
        ' item row current.
        GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
        If GrdDetails.RowIsVisible(GrdDetails.Row) = False Then
            Me.GrdDetails.TopRow = Me.GrdDetails.Row
        End If
    End Sub

    ''' <summary>
    ''' Adds the single folder or file named by a typed URL. The URL is resolved, classified as
    ''' folder or file, validated against the destination, then recorded by AddItem.
    ''' </summary>
    Private Sub DoAddFromText()
        Dim blnAddedFromSelection As Boolean
        Dim objSourceList, objTargetList As SPList
        Dim strSourceLibraryUrl, strDestinationLibraryUrl, strDestinationLocationUrl, strErrorMessage As String
        Dim strSourceURLValue, strDestinationURLValue As String
        Dim strSourceItemName As String
        Dim objDestinationLocation As DestinationLocation = Nothing
        Dim intLocationRow As Integer
        Dim objSourceFile As SPFile
        Dim objSourceFolder As SPFolder
        Dim strSourceLocationUrl1 As String

        ' -1 and a Nothing location tell AddItem to look up or create the grid rows itself.
        intLocationRow = -1

        Me.mobjSPProcessStatusUpdaterWithCancel.OnProcessStatusUpdate("Adding " & txtSourceURL.Text)

        strSourceURLValue = LCase(txtSourceURL.Text)
        strDestinationURLValue = LCase(txtDestinationURL.Text)

        Try
            objSourceList = Me.GetListForURL(strSourceURLValue, strSourceLibraryUrl, strSourceLocationUrl1)
        Catch exp As Exception
            MessageBox.Show(Me, "The source URL entered is invalid." & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid folder / file URL that exists in a SharePoint Library.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtSourceURL.Focus()
            Exit Sub
        End Try

        ' The folder lookup is built before the incomplete-URL check, but it is not used until
        ' that check passes.
        objSourceFolder = objSourceList.ParentWeb.GetFolder(objSourceList.RootFolder.ServerRelativeUrl & strSourceLocationUrl1)

        ' An empty location means the URL names a library itself, which cannot be exported whole.
        If strSourceLibraryUrl = "" Or strSourceLocationUrl1 = "" Then
            MessageBox.Show(Me, "The source URL entered is incomplete." & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid folder / file URL that exists in a SharePoint Library.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtSourceURL.Focus()
            Exit Sub
        End If

        If objSourceFolder.Exists = True Then
            strSourceItemName = objSourceFolder.Name
            strSourceLocationUrl1 = Mid(objSourceFolder.ServerRelativeUrl, Len(objSourceList.RootFolder.ServerRelativeUrl) + 1)
        Else
            objSourceFile = objSourceList.ParentWeb.GetFile(objSourceList.RootFolder.ServerRelativeUrl & strSourceLocationUrl1)

            If objSourceFile.Exists = True Then
                strSourceItemName = objSourceFile.Name
                ' Here the flag means the source is a file; IsValidSelection then skips the
                ' nested-folder checks.
                blnAddedFromSelection = True
                strSourceLocationUrl1 = Mid(objSourceFile.ServerRelativeUrl, Len(objSourceList.RootFolder.ServerRelativeUrl) + 1)
            Else
                MessageBox.Show(Me, "No folder / file with the URL '" & strSourceLocationUrl1 & "' exists in '" & strSourceLibraryUrl & "'." & ControlChars.CrLf & ControlChars.CrLf & "Enter a valid folder / file URL that exists in a SharePoint Library.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtSourceURL.Focus()
                Exit Sub
            End If
        End If

        ' Shows the resolved URL in the box, as GetDestinationList does for the destination.
        Me.txtSourceURL.Text = strSourceLibraryUrl & strSourceLocationUrl1

        objTargetList = Me.GetDestinationList(strDestinationLibraryUrl, strDestinationLocationUrl)
        If IsNothing(objTargetList) = True Then Exit Sub

        ' Reduces the typed URL to its container. For example, L & "/a/b.doc" becomes L & "/a",
        ' which is compared with the destination; the result is lower case.
        strSourceURLValue = LCase(Mid(strSourceURLValue, 1, InStrRev(strSourceURLValue, "/") - 1))
        If Me.IsValidSelection(strSourceURLValue, strSourceItemName, Me.txtDestinationURL.Text, blnAddedFromSelection, strErrorMessage) = True Then
            ' AddItem returns False only when the item already exists at that destination
            ' location.
            If Me.AddItem(strSourceLibraryUrl, strDestinationLibraryUrl, strDestinationLocationUrl, strSourceLocationUrl1, objDestinationLocation, intLocationRow) = False Then
                MessageBox.Show(Me, "'" & Me.txtSourceURL.Text & "' have been already added for export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            MessageBox.Show(Me, strErrorMessage, mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Adds the folder selected in the source tree. Its parent node's URL is the container, and the
    ''' node text is the folder name checked for nesting.
    ''' </summary>
    Private Sub DoAddFromTree()
        Dim objSourceList, objTargetList As SPList
        Dim strDestinationLibraryUrl, strDestinationLocationUrl, strErrorMessage As String
        Dim strSourceURL, strSourceItemName As String
        Dim strSourceLibraryUrl, strSourceLocationPath As String
        Dim objDestinationLocation As DestinationLocation = Nothing
        Dim intLocationRow As Integer

        intLocationRow = -1

        'Selection in treeview
        With CType(Me.tvSource.SelectedNode, SPTreeNode)
            ' Only folder nodes can be exported; libraries and every other node type are refused.
            If .Type <> SPTreeNodeType.Folder Then
                MessageBox.Show(Me, Common.Product.ShortName & " doesn't support export of an entire library." & ControlChars.CrLf & ControlChars.CrLf & "Select a folder to export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.tvSource.Focus()
                Exit Sub
            End If

            strSourceURL = CType(.Parent, SPTreeNode).Url
            strSourceItemName = .Text

            Me.mobjSPProcessStatusUpdaterWithCancel.OnProcessStatusUpdate("Adding " & .Url)

            ' Exceptions from this lookup are not caught here; DoAdd logs them.
            objSourceList = Me.GetListForURL(.Url, strSourceLibraryUrl, strSourceLocationPath)

            'Get the destination library based on the Destination URL entered in the text box
            objTargetList = Me.GetDestinationList(strDestinationLibraryUrl, strDestinationLocationUrl)
            If IsNothing(objTargetList) = True Then Exit Sub

            If Me.IsValidSelection(strSourceURL, strSourceItemName, Me.txtDestinationURL.Text, False, strErrorMessage) = True Then
                If Me.AddItem(strSourceLibraryUrl, strDestinationLibraryUrl, strDestinationLocationUrl, strSourceLocationPath, objDestinationLocation, intLocationRow) = False Then
                    MessageBox.Show(Me, "'" & .Url & "' have been already added for export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show(Me, strErrorMessage, mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds every item selected in the list view, which shows the contents of the selected tree
    ''' node. The container is validated once, each item is then validated and added in turn, and
    ''' duplicates and the last error are reported after the loop.
    ''' </summary>
    Private Sub DoAddFromList()
        Dim blnIsAdded As Boolean
        Dim intTotalSelected, intCurrentItem As Integer
        Dim objSourceList, objTargetList As SPList
        Dim objSelectedItem As ListViewItem
        Dim strSourceLibraryUrl, strDestinationLibraryUrl, strDestinationLocationUrl As String
        Dim strErrorMessage As String = ""
        Dim strSourceItemURL As String
        Dim strSourceLocationPath As String
        Dim intLocationRow As Integer
        Dim objDestinationLocation As DestinationLocation = Nothing
        ' Reset only once, so AddItem reuses the location and row it resolves for the first added
        ' item for the rest of the batch.
        intLocationRow = -1

        If Me.lvSource.SelectedItems.Count = 0 Then Exit Sub

        'Selection in listview
        With CType(Me.tvSource.SelectedNode, SPTreeNode)
            strSourceItemURL = LCase(.Url)
            'search for Source List object and Source Library URL
            objSourceList = Me.GetListForURL(strSourceItemURL, strSourceLibraryUrl, strSourceLocationPath)

            'Get the destination library based on the Destination URL entered in the text box
            objTargetList = Me.GetDestinationList(strDestinationLibraryUrl, strDestinationLocationUrl)
            If IsNothing(objTargetList) = True Then
                Exit Sub
            End If


            ' An empty item name restricts this to the same-container check, so selecting items
            ' that already sit in the destination fails before any item is added.
            If Me.IsValidSelection(strSourceItemURL, "", Me.txtDestinationURL.Text, False, strErrorMessage) = False Then
                MessageBox.Show(Me, strErrorMessage, mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            intCurrentItem = 0
            intTotalSelected = Me.lvSource.SelectedItems.Count

            ' Redraw is suspended during the batch and restored after the loop; an exception in
            ' between leaves it off, because DoAdd does not reset it.
            Me.GrdDetails.Redraw = RedrawSettings.flexRDNone


            For Each objSelectedItem In Me.lvSource.SelectedItems
                If mblnIsAdditionCancelled Then Exit For
                Me.mobjSPProcessStatusUpdaterWithCancel.OnProcessStatusUpdate("Adding " & .Url & "/" & objSelectedItem.Text)
                ' The list's second column decides the kind: "File" skips the folder-nesting
                ' checks, and anything else is treated as a folder.
                If Me.IsValidSelection(strSourceItemURL, objSelectedItem.Text, Me.txtDestinationURL.Text, objSelectedItem.SubItems(1).Text = "File", strErrorMessage) = True Then
                    If Me.AddItem(strSourceLibraryUrl, strDestinationLibraryUrl, strDestinationLocationUrl, strSourceLocationPath & "/" & objSelectedItem.Text, objDestinationLocation, intLocationRow) = False Then
                        ' Despite its name, this flag records that at least one item was a
                        ' duplicate.
                        blnIsAdded = True
                    End If
                End If
                intCurrentItem += 1
                ' The percentage is an integer count divided by the total: the 3rd of 4 items
                ' reports 75.
                Me.mobjSPProcessStatusUpdaterWithCancel.OnProcessStatusUpdate("Adding " & .Url & "/" & objSelectedItem.Text, intCurrentItem / intTotalSelected * 100)
            Next


            Me.GrdDetails.Redraw = RedrawSettings.flexRDDirect

            If blnIsAdded = True Then
                ' Both IIf branches are evaluated, which is harmless here because SelectedItems(0)
                ' exists once the count check has passed.
                MessageBox.Show(Me, IIf(intTotalSelected = 1, "'" & .Url & "/" & Me.lvSource.SelectedItems(0).Text & "'", "One or more items(s)") & " have been already added for export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Only the last validation error of the batch is kept and shown, once.
            If strErrorMessage <> "" Then
                MessageBox.Show(Me, strErrorMessage, mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Records one source item under a destination library and location, in both the settings and
    ''' the grid. Returns True when it adds a row and False when the item is already at that
    ''' location. The ByRef location and row let a batch skip the lookups after the first item.
    ''' </summary>
    Private Function AddItem(ByVal SourceLibraryURL As String, ByVal DestinationLibraryURL As String, _
                             ByVal DestinationLocation As String, ByVal SourceItemURL As String, _
                             ByRef objDestinationLocation As DestinationLocation, ByRef intLocationRow As Integer) As Boolean

        Dim objLibrarySetting As LibrarySetting
        Dim objDestinationLibrary As DestinationLibrary
        Dim blnItemAdded As Boolean
        Dim intItemRow As Integer
        Dim intSourceLibraryRow As Integer = -1

        ' Both paths get a leading "/", so the keys match however the caller built them; an empty
        ' location stays empty.
        If SourceItemURL.StartsWith("/") = False Then SourceItemURL = "/" & SourceItemURL

        If DestinationLocation <> "" Then
            If DestinationLocation.StartsWith("/") = False Then DestinationLocation = "/" & DestinationLocation
        End If

        ' In this block blnItemAdded actually means the entry already exists. With an empty grid
        ' the settings lookup is skipped and a new library setting is added directly.
        If IsNothing(objDestinationLocation) Then
            blnItemAdded = (Me.GrdDetails.Rows > 1)
            If blnItemAdded Then
                objLibrarySetting = Me.mobjExportSettings.Items.Item(SourceLibraryURL)
                blnItemAdded = (IsNothing(objLibrarySetting) = False)
            End If
            If blnItemAdded = False Then
                'Adding 
                objLibrarySetting = Me.mobjExportSettings.Items.Add(SourceLibraryURL)
                Me.mblnHasLibraryItemsChanged = True
            End If

            If blnItemAdded Then
                objDestinationLibrary = objLibrarySetting.DestinationLibraries.Item(DestinationLibraryURL)
                blnItemAdded = (IsNothing(objDestinationLibrary) = False)
            End If
            If blnItemAdded = False Then
                'Adding 
                objDestinationLibrary = objLibrarySetting.DestinationLibraries.Add(DestinationLibraryURL)
                Me.mblnHasLibraryItemsChanged = True
            End If

            ' When the destination library is new, all three grid rows are added at once. The
            ' library row is hidden and the location row is bold at outline level 1. The caller's
            ' ByRef location stays Nothing, so the next call repeats the lookup and finds these
            ' entries.
            If blnItemAdded = False Then
                objDestinationLibrary.Locations.Add(DestinationLocation).Items.Add(SourceItemURL)

                'Add Library Row
                Me.GrdDetails.AddItem(SourceLibraryURL & ControlChars.Tab & DestinationLibraryURL)
                Me.GrdDetails.IsSubtotal(Me.GrdDetails.Rows - 1) = True
                Me.GrdDetails.RowHidden(Me.GrdDetails.Rows - 1) = True

                'Add Location Row
                Me.GrdDetails.AddItem(SourceLibraryURL & ControlChars.Tab & DestinationLibraryURL & DestinationLocation)
                Me.GrdDetails.IsSubtotal(Me.GrdDetails.Rows - 1) = True
                Me.GrdDetails.Cell(CellPropertySettings.flexcpFontBold, Me.GrdDetails.Rows - 1, 0, , 1) = True
                Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Rows - 1) = 1

                'Add Item Row
                Me.GrdDetails.AddItem(SourceItemURL & ControlChars.Tab & DestinationLibraryURL & DestinationLocation & IIf(DestinationLocation = "/", "", "/") & Mid(SourceItemURL, InStrRev(SourceItemURL, "/") + 1))
                Me.cmdOK.Enabled = True
                Me.tlbrBtnRemove.Enabled = True
                Me.tlbrBtnRemoveAll.Enabled = True
                Me.GrdDetails.Row = Me.GrdDetails.Rows - 1
                Me.mblnHasDataChanged = True
                Return True
            End If

            ' The existing library row is found by its source and destination pair. The row just
            ' below it is its first location, and a new location is added as that row's last
            ' sibling.
            intSourceLibraryRow = GetLibraryRow(SourceLibraryURL, DestinationLibraryURL)

            objDestinationLocation = objDestinationLibrary.Locations.Item(DestinationLocation)

            If IsNothing(objDestinationLocation) Then
                objDestinationLocation = objDestinationLibrary.Locations.Add(DestinationLocation)
                intLocationRow = Me.GrdDetails.GetNode(intSourceLibraryRow + 1).AddNode(NodeTypeSettings.flexNTLastSibling, SourceLibraryURL).Row
                Me.GrdDetails.TextMatrix(intLocationRow, 1) = DestinationLibraryURL & DestinationLocation
                Me.GrdDetails.Cell(CellPropertySettings.flexcpFontBold, intLocationRow, 0, , 1) = True
            Else
                intLocationRow = GetLocationRow(intSourceLibraryRow, DestinationLocation)
            End If

            ' Expands the location so that the item about to be added is visible.
            Me.GrdDetails.IsCollapsed(intLocationRow) = CollapsedSettings.flexOutlineExpanded
        End If

        ' IndexOf returning -1 is the only case that adds; a repeat of the same item URL at the
        ' same location returns False.
        If objDestinationLocation.Items.IndexOf(SourceItemURL) = -1 Then
            objDestinationLocation.Items.Add(SourceItemURL)
            intItemRow = Me.GrdDetails.GetNode(intLocationRow).AddNode(NodeTypeSettings.flexNTLastChild, SourceItemURL).Row
            Me.GrdDetails.TextMatrix(intItemRow, 1) = DestinationLibraryURL & DestinationLocation & IIf(DestinationLocation = "/", "", "/") & Mid(SourceItemURL, InStrRev(SourceItemURL, "/") + 1)
            Me.GrdDetails.IsSubtotal(intItemRow) = False
            Me.GrdDetails.Row = intItemRow
            Me.cmdOK.Enabled = True
            Me.tlbrBtnRemove.Enabled = True
            Me.tlbrBtnRemoveAll.Enabled = True
            Me.mblnHasDataChanged = True
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Walks library rows from row 1 by next-sibling links, comparing both columns exactly, and
    ''' returns -1 when no pair matches.
    ''' </summary>
    Private Function GetLibraryRow(ByVal SourceLibraryURL As String, ByVal DestinationLibraryURL As String) As Integer
        Dim intRow As Integer
        intRow = 1
        Do
            If Me.GrdDetails.TextMatrix(intRow, 0) = SourceLibraryURL AndAlso Me.GrdDetails.TextMatrix(intRow, 1) = DestinationLibraryURL Then
                Return intRow
            Else
                intRow = Me.GrdDetails.GetNodeRow(intRow, NodeTypeSettings.flexNTNextSibling)
                If intRow = -1 Then
                    Return intRow
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Starts at the first location under the library and walks siblings until column 1 equals the
    ''' library's destination URL followed by LocationURL, or returns -1.
    ''' </summary>
    Private Function GetLocationRow(ByVal LibraryRow As Integer, ByVal LocationURL As String) As Integer
        Dim intRow As Integer

        intRow = LibraryRow + 1
        Do
            If Me.GrdDetails.TextMatrix(intRow, 1) = Me.GrdDetails.TextMatrix(LibraryRow, 1) & LocationURL Then
                Return intRow
            Else
                intRow = Me.GrdDetails.GetNodeRow(intRow, NodeTypeSettings.flexNTNextSibling)
                If intRow = -1 Then
                    Return intRow
                End If
            End If
        Loop
    End Function

#End Region

#Region " Remove & Modify "

    ''' <summary>
    ''' Removes the selected item, location or library. Removal cascades upward: the last item of a
    ''' location removes the location, and the last location removes the destination library. The
    ''' source library setting goes only when it has no other destination library.
    ''' </summary>
    Private Sub DoRemove()
        Dim intRowToRemove, intSourceLibraryRow As Integer
        Dim byDeletionLevel As Byte
        Dim strSourceLibrary, strDestinationLibrary, strLocationPath As String
        Dim strSourceItemURL As String

        'If empty grid selected do nothing
        If Me.GrdDetails.Rows = 1 Then
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        'Library row
        If Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) And Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Row) = 0 Then
            intSourceLibraryRow = Me.GrdDetails.Row
            intRowToRemove = -1
            byDeletionLevel = 0
            strLocationPath = ""
        ElseIf Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) And Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Row) = 1 Then
            'Location row
            intRowToRemove = Me.GrdDetails.Row
            intSourceLibraryRow = Me.GrdDetails.GetNodeRow(Me.GrdDetails.Row, NodeTypeSettings.flexNTParent)
            byDeletionLevel = 1
            strLocationPath = Me.GrdDetails.TextMatrix(intRowToRemove, 1)
        Else
            ' For an item row, the parent is the location row and the grandparent is the library
            ' row.
            intRowToRemove = Me.GrdDetails.GetNodeRow(Me.GrdDetails.Row, NodeTypeSettings.flexNTParent)
            intSourceLibraryRow = Me.GrdDetails.GetNodeRow(intRowToRemove, NodeTypeSettings.flexNTParent)
            strLocationPath = Me.GrdDetails.TextMatrix(intRowToRemove, 1)
            strSourceItemURL = Me.GrdDetails.TextMatrix(Me.GrdDetails.Row, 0)
            byDeletionLevel = 2
        End If

        strSourceLibrary = Me.GrdDetails.TextMatrix(intSourceLibraryRow, 0)
        strDestinationLibrary = Me.GrdDetails.TextMatrix(intSourceLibraryRow, 1)
        If strLocationPath <> "" Then
            ' The location row shows the destination library URL followed by the location, so
            ' stripping the library's length leaves the key. For example, L & "/Sub" becomes
            ' "/Sub".
            strLocationPath = Mid(strLocationPath, Len(strDestinationLibrary) + 1)
        End If

        If byDeletionLevel = 2 Then
            If Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Item(strDestinationLibrary).Locations.Item(strLocationPath).Items.Count > 1 Then
                Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Item(strDestinationLibrary).Locations.Item(strLocationPath).Items.Remove(strSourceItemURL)
                Me.GrdDetails.RemoveItem(Me.GrdDetails.Row)
            Else
                byDeletionLevel = 1
            End If
        End If

        If byDeletionLevel = 1 Then
            If Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Item(strDestinationLibrary).Locations.Count > 1 Then
                Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Item(strDestinationLibrary).Locations.Remove(strLocationPath)
                Me.GrdDetails.GetNode(intRowToRemove).RemoveNode()
            Else
                byDeletionLevel = 0
            End If
        End If

        If byDeletionLevel = 0 Then
            If Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Count > 1 Then
                Me.ExportSettings.Items.Item(strSourceLibrary).DestinationLibraries.Remove(strDestinationLibrary)
                Me.mblnHasLibraryItemsChanged = True
            Else
                Me.ExportSettings.Items.Remove(strSourceLibrary)
                Me.mblnHasLibraryItemsChanged = True
            End If
            ' Both library-level outcomes remove the same grid node, because each library row
            ' holds one source and destination pair.
            Me.GrdDetails.GetNode(intSourceLibraryRow).RemoveNode()
        End If

        Me.tlbrBtnRemove.Enabled = (Me.GrdDetails.Rows > 1)
        Me.tlbrBtnRemoveAll.Enabled = (Me.GrdDetails.Rows > 1)
        ' After the rows shift, Change stays on only if the current row is still a location row.
        Me.tlbrBtnChange.Enabled = (Me.GrdDetails.Rows > 1 And Me.GrdDetails.Row >= 2 And Me.GrdDetails.Row <= Me.GrdDetails.Rows - 1 AndAlso Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) = True AndAlso Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Row) = 1)

        Me.mblnHasDataChanged = True
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub DoRemoveAll()
        Dim objResult As DialogResult

        If Me.GrdDetails.Rows = 1 Then Exit Sub

        ' Button2 makes No the default, so pressing Enter does not clear the list.
        objResult = MessageBox.Show(Me, "This action will remove all items added for export." & ControlChars.CrLf & ControlChars.CrLf & "Are you sure to proceed?", "Remove confirmation", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If objResult = DialogResult.No Then Exit Sub

        ' Setting Rows to 1 keeps only the header row; the settings are cleared to match.
        Me.GrdDetails.Rows = 1
        Me.mobjExportSettings.Items.Clear()
        Me.tlbrBtnRemove.Enabled = False
        Me.tlbrBtnRemoveAll.Enabled = False
        Me.tlbrBtnChange.Enabled = False
        Me.mblnHasLibraryItemsChanged = True
        Me.mblnHasDataChanged = True

    End Sub

    ''' <summary>
    ''' Opens frmChangeLocation for the selected location row. It stores the source library, the old
    ''' and new destinations, and whether the move option was checked in form fields, then runs
    ''' "ChangeDestination" through a fresh updater.
    ''' </summary>
    Private Sub DoChangeDestination()
        Dim ChangeLoc As frmChangeLocation
        Dim intSourceLibraryRow As Integer

        If Me.GrdDetails.Rows = 1 Then Exit Sub

        ' Only subtotal rows pass this check; item rows are ignored.
        If Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) = False Then Exit Sub

        'Instantiate the change location dialog box
        ChangeLoc = New frmChangeLocation
        'Get the destination library
        mintRowToRemove = Me.GrdDetails.Row
        intSourceLibraryRow = Me.GrdDetails.GetNodeRow(mintRowToRemove, NodeTypeSettings.flexNTParent)
        mstrSourceLibraryURL = Me.GrdDetails.TextMatrix(intSourceLibraryRow, 0)

        mstrOldDestinationLibraryURL = Me.GrdDetails.TextMatrix(intSourceLibraryRow, 1)
        mstrOldDestinationLocationURL = Me.GrdDetails.TextMatrix(Me.GrdDetails.Row, 1)
        ' Keeps only the location part by removing the destination library prefix, the same way
        ' DoRemove does.
        mstrOldDestinationLocationURL = Mid(mstrOldDestinationLocationURL, Len(mstrOldDestinationLibraryURL) + 1)
        'Load fields
        'Source library
        ChangeLoc.txtSourceLibrary.Text = mstrSourceLibraryURL
        'Selected Destination
        ChangeLoc.txtSelectedDestination.Text = mstrOldDestinationLibraryURL & mstrOldDestinationLocationURL
        If ChangeLoc.ShowDialog(Me) = DialogResult.Cancel Then
            ChangeLoc = Nothing
            Exit Sub
        Else
            'The destination changed successfully
            mstrNewDestinationLibraryURL = ChangeLoc.NewLibraryURL
            mstrNewDestinationLocationURL = ChangeLoc.NewLocationPath
            mblnIsRemoveSelection = ChangeLoc.optMove.Checked
        End If
        ChangeLoc = Nothing
        ' The WithEvents field is assigned a new instance so that its ProcessStart handler runs
        ' ChangeDestination; the field is cleared again once the process returns.
        mobjSPProcessStatusUpdater = New SPProcessStatusUpdater(False)
        mobjSPProcessStatusUpdater.StartProcess(Me, "ChangeDestination", Nothing)
        mobjSPProcessStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' Re-adds every item of the old location under the new destination through AddItem. When the
    ''' move option was checked it then removes the old location, climbing to the destination
    ''' library and source library when they become empty.
    ''' </summary>
    Private Sub ChangeDestination()
        Dim blnItemsModified, blnItemAlreadyExists As Boolean
        Dim intTotalItemsToAdd, intAddedItems As Integer
        Dim strNewSourceItemPath, strTargetLibraryURL, strLibraryLookupName As String
        Dim objLibrarySetting As LibrarySetting
        Dim objDestinationLibrary As DestinationLibrary
        Dim objDestinationLocation As DestinationLocation
        Dim objLibraryItem As LibraryItem
        Dim objNewDestinationLocation As DestinationLocation = Nothing
        Dim intLocationRow As Integer

        'Does not matter since the destination location is added to the detail grid only in the below
        intLocationRow = -1

        Try
            intAddedItems = 0
            objLibrarySetting = Me.ExportSettings.Items.Item(mstrSourceLibraryURL)
            objDestinationLibrary = objLibrarySetting.DestinationLibraries.Item(mstrOldDestinationLibraryURL)
            objDestinationLocation = objDestinationLibrary.Locations.Item(mstrOldDestinationLocationURL)
            strTargetLibraryURL = ""

            Dim objSourceList As SPList
            Dim strSourceLibraryUrl As String
            Dim objSourceFile As SPFile

            ' Only the list is used; the ByRef outputs land in variables whose values are ignored.
            objSourceList = Me.GetListForURL(mstrSourceLibraryURL, strLibraryLookupName, strSourceLibraryUrl)

            intTotalItemsToAdd = objDestinationLocation.Items.Count

            intAddedItems = 0

            For Each objLibraryItem In objDestinationLocation.Items

                blnItemAlreadyExists = False

                Me.mobjSPProcessStatusUpdater.OnProcessStatusUpdate("Adding " & objLibraryItem.Source, intAddedItems / intTotalItemsToAdd * 100)

                ' A file found at this path makes the item count as a file for IsValidSelection;
                ' any other item is checked as a folder.
                objSourceFile = objSourceList.ParentWeb.GetFile(objSourceList.RootFolder.ServerRelativeUrl & objLibraryItem.Source)

                If objSourceFile.Exists = True Then
                    'The item is a file
                    blnItemAlreadyExists = True
                End If


                ' Splits each stored path at its last "/". For example, "/A/b.doc" gives the
                ' container source library URL & "/A" and the name "b.doc". strNewSourceItemPath
                ' receives the error text.
                If Me.IsValidSelection(mstrSourceLibraryURL & Mid(objLibraryItem.Source, 1, InStrRev(objLibraryItem.Source, "/") - 1), Mid(objLibraryItem.Source, InStrRev(objLibraryItem.Source, "/") + 1), mstrNewDestinationLibraryURL & mstrNewDestinationLocationURL, blnItemAlreadyExists, strNewSourceItemPath) = True Then
                    'Try to add in the new location
                    If Me.AddItem(mstrSourceLibraryURL, mstrNewDestinationLibraryURL, mstrNewDestinationLocationURL, objLibraryItem.Source, objNewDestinationLocation, intLocationRow) = False Then
                        ' True means at least one item already existed at the new destination.
                        blnItemsModified = True
                    End If
                Else
                    ' Error while copy
                    MessageBox.Show(Me, strNewSourceItemPath, mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                intAddedItems += 1

                Me.mobjSPProcessStatusUpdater.OnProcessStatusUpdate("Adding " & objLibraryItem.Source, intAddedItems / intTotalItemsToAdd * 100)
            Next

            If blnItemsModified Then
                MessageBox.Show(Me, "One or more items(s) have been already added for export.", mcstrMessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            objSourceList = Nothing

            ' With the move option, the whole old location is removed, including items skipped as
            ' invalid or duplicate above.
            If Me.mblnIsRemoveSelection Then
                Me.mobjSPProcessStatusUpdater.OnProcessStatusUpdate("Removing...")

                objDestinationLibrary.Locations.Remove(Me.mstrOldDestinationLocationURL)

                If objDestinationLibrary.Locations.Count = 0 Then
                    objLibrarySetting.DestinationLibraries.Remove(mstrOldDestinationLibraryURL)
                    ' When the destination library has no locations left, the grid node to remove
                    ' becomes the library row instead of the location row.
                    mintRowToRemove = Me.GrdDetails.GetNodeRow(mintRowToRemove, NodeTypeSettings.flexNTParent)
                    If objLibrarySetting.DestinationLibraries.Count = 0 Then
                        Me.ExportSettings.Items.Remove(mstrSourceLibraryURL)
                    End If
                End If
                Me.GrdDetails.GetNode(Me.mintRowToRemove).RemoveNode()
                Me.mblnHasDataChanged = True
                Me.mblnHasLibraryItemsChanged = True
            End If
        Catch ex As Exception
            ' Errors are logged with the old and new destination in quotes, so an empty location
            ' is visible in the log.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, mstrSourceLibraryURL, mstrOldDestinationLibraryURL, "'" & mstrOldDestinationLocationURL & "'", mstrNewDestinationLibraryURL, "'" & mstrNewDestinationLocationURL & "'")
        Finally
            Me.mobjSPProcessStatusUpdater.OnProcessStatusUpdate("Updating please wait...")
            GrdDetails.AutoSize(0, GrdDetails.Cols - 1)
            ' Runs even after an error, so the Change button matches whatever row is current.
            Me.tlbrBtnChange.Enabled = (Me.GrdDetails.IsSubtotal(Me.GrdDetails.Row) = True AndAlso Me.GrdDetails.RowOutlineLevel(Me.GrdDetails.Row) = 1)
        End Try
    End Sub

#End Region

#Region " Set Control Manipulation "

    ''' <summary>
    ''' Chooses what DoAdd adds. The typed URL (0) is used when no node is selected or the box
    ''' differs from the node's URL, ignoring case and spaces; otherwise the tree node (1), or the
    ''' list items (2) when any are selected.
    ''' </summary>
    Private Sub SetActiveControl()
        If IsNothing(Me.tvSource.SelectedNode) Then
            Me.mbySource = 0
        ElseIf LCase(CType(Me.tvSource.SelectedNode, SPTreeNode).Url) <> LCase(Trim(Me.txtSourceURL.Text)) Then
            Me.mbySource = 0
        Else
            If Me.lvSource.SelectedItems.Count = 0 Then
                Me.mbySource = 1
            Else
                Me.mbySource = 2
            End If
        End If
    End Sub

    Private Sub SetSourceURL(ByVal ANode As SPTreeNode)
        ' Root nodes are not copied into the box, so the previous URL stays.
        If (ANode.Type = SPTreeNodeType.Root) Then Exit Sub
        Me.txtSourceURL.Text = ANode.Url
    End Sub

    Private Sub SetDestinationURL(ByVal ANode As SPTreeNode)
        ' Same root rule for the destination box; GetDestinationList rejects other non-library,
        ' non-folder nodes later.
        If (ANode.Type = SPTreeNodeType.Root) Then Exit Sub
        Me.txtDestinationURL.Text = ANode.Url
    End Sub

#End Region

End Class
