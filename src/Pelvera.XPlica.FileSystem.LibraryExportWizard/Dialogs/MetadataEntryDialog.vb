' Windows Forms dialog that collects metadata export options: whether to write a metadata file,
' its format, which library columns it holds, and the file-system date settings. The public
' properties push values into the radio buttons, and the CheckedChanged handlers read each
' button's Tag back into the fields, so both paths keep the same state. On its first activation
' the form enables controls from the two flags. If a metadata file is wanted, it starts the status
' updater, whose ProcessStart handler loads the column list, and then ticks columns by the chosen
' preset. It also acts as a metadata tracker: callers set four write-only values and then call
' TrackMetadata.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.SharePoint.Browsing

Namespace Dialogs
    Partial Public Class MetadataEntryDialog
        Inherits System.Windows.Forms.Form
        Implements IAppliable, Pelvera.XPlica.FileSystem.Exporting.IMetadataTracker

        Public Sub New()

            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Only stores the flag. OnActivated reads it once, on first activation, to enable the
        ''' metadata controls and load the column list, so set it before the form is shown.
        ''' </summary>
        Public Property CreateMetadataFile() As Boolean
            Get
                Return _createMetadataFile
            End Get
            Set(ByVal Value As Boolean)
                _createMetadataFile = Value
            End Set
        End Property
        ''' <summary>
        ''' Only stores the flag. InvalidateMetadataOptions uses it to enable the file-system date
        ''' settings group.
        ''' </summary>
        Public Property ExporyPhysicalFile() As Boolean
            Get
                Return _exportPhysicalFile
            End Get
            Set(ByVal Value As Boolean)
                _exportPhysicalFile = Value
            End Set
        End Property

        Public Property MetadataFileType() As Pelvera.XPlica.FileSystem.Exporting.MetadataFileType
            Get
                Return _metadataFileType
            End Get
            Set(ByVal Value As Pelvera.XPlica.FileSystem.Exporting.MetadataFileType)
                _metadataFileType = Value

                ' Checking a radio button raises its CheckedChanged, which writes the button's Tag
                ' back into _metadataFileType. A value outside these three cases leaves the
                ' buttons as they were.
                Select Case _metadataFileType
                    Case Exporting.MetadataFileType.CSV
                        optCSV.Checked = True
                    Case Exporting.MetadataFileType.MDB
                        optMDB.Checked = True
                    Case Exporting.MetadataFileType.XLS
                        optXLS.Checked = True
                End Select
            End Set
        End Property

        ' Returns/Sets the column option value
        Public Property MetadataColumnType() As Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType
            Get
                Return _metadataColumnType
            End Get
            Set(ByVal Value As Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType)
                _metadataColumnType = Value

                ' Checking a button here runs MetadataColumnTypeCheckedChanged, which also
                ' re-applies the column preset to the list.
                Select Case _metadataColumnType
                    Case Exporting.MetadataColumnType.AllColumns
                        optAllColumns.Checked = True
                    Case Exporting.MetadataColumnType.SystemColumns
                        optSystemColumns.Checked = True
                    Case Exporting.MetadataColumnType.CustomColumns
                        optCustomColumns.Checked = True
                    Case Exporting.MetadataColumnType.SpecificColumns
                        optSpecificColumns.Checked = True
                End Select
            End Set
        End Property

        Public Property SelectedColumns() As System.Collections.Hashtable
            Get
                ' The ticked columns, internal name to display name, once the list is loaded.
                If IsMetadataColumnLoaded Then
                    _selectedColumns = New System.Collections.Hashtable
                    For Each metadataColumn As MetadataColumn In lstMetadataColumns.CheckedItems
                        _selectedColumns(metadataColumn.InternalName) = metadataColumn.DisplayName
                    Next
                End If
                Return _selectedColumns
            End Get
            Set(ByVal Value As System.Collections.Hashtable)
                _selectedColumns = Value

                ' Ticks are synced only when the list is loaded. An item is ticked exactly when
                ' its InternalName is a key in the given table, and the display-name values are
                ' ignored.
                If IsMetadataColumnLoaded Then
                    Dim metadataColumn As MetadataColumn
                    Dim index As Integer
                    For index = 0 To lstMetadataColumns.Items.Count - 1
                        metadataColumn = lstMetadataColumns.Items.Item(index)
                        lstMetadataColumns.SetItemChecked(index, _selectedColumns.ContainsKey(metadataColumn.InternalName))
                    Next
                End If
            End Set
        End Property

        WriteOnly Property ApplyToDialog() As ApplyOptionDialog Implements IAppliable.ApplyToDialog
            Set(ByVal Value As ApplyOptionDialog)
                _applyToDialog = Value
                ' LoadList runs at once, so the assigned dialog must not be Nothing.
                ' cmdApplyTo_Click and cmdOK_Click also use it, so it has to be set before the
                ' user can click either button.
                _applyToDialog.LoadList()
            End Set
        End Property

        Public WriteOnly Property MetadataColumnTracker() As Pelvera.XPlica.FileSystem.Exporting.IMetadataTracker
            Set(ByVal Value As Pelvera.XPlica.FileSystem.Exporting.IMetadataTracker)
                _tracker = Value
            End Set
        End Property

        Public SourceUrl As String 'Stores the current selected library for exporting
        Private _applyToDialog As ApplyOptionDialog
        Private _createMetadataFile As Boolean
        Private _exportPhysicalFile As Boolean
        Private _metadataFileType As Pelvera.XPlica.FileSystem.Exporting.MetadataFileType
        Private _metadataColumnType As Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType
        Private _selectedColumns As New System.Collections.Hashtable()
        Private _tracker As Pelvera.XPlica.FileSystem.Exporting.IMetadataTracker
        ''' <summary>
        ''' Gates the SelectedColumns getter and setter. Until it is True they work only on the
        ''' stored table and never touch the checked list.
        ''' </summary>
        Private IsMetadataColumnLoaded As Boolean = False
        ''' <summary>
        ''' True only while SelectMetadataColumnList ticks items, so lstMetadataColumns_ItemCheck
        ''' can tell preset ticks from user clicks.
        ''' </summary>
        Private CalledByLoadMetadataColumnList As Boolean = False

        Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
            MyBase.OnActivated(e)
            ' Static keeps the value across calls for this form instance, so the setup below runs
            ' on the first activation only and not when focus returns from the Apply To dialog.
            Static activated As Boolean
            If Not activated Then
                activated = True
                Me.Refresh()
                Me.Select()

                Me.InvalidateMetadataOptions()

                If Me.CreateMetadataFile Then
                    ' The updater's ProcessStart event is handled by
                    ' processStatusUpdater_ProcessStart, which loads the column list.
                    ' SelectMetadataColumnList then ticks whatever items the list holds at that
                    ' point.
                    Me.processStatusUpdater.StartProcess(Me, Nothing, Nothing)
                    ' Booting Metadata Column List
                    SelectMetadataColumnList()
                End If

            End If
        End Sub

        ''' <summary>
        ''' WithEvents is needed so the ProcessStart handler below is wired to this instance.
        ''' </summary>
        Private WithEvents processStatusUpdater As New SPProcessStatusUpdater(False)

        Private Sub EnableMetadataOptions(Optional ByVal enabled As Boolean = True)
            Me.lblMetadataFileType.Enabled = enabled
            Me.optCSV.Enabled = enabled
            Me.optMDB.Enabled = enabled
            Me.optXLS.Enabled = enabled

            Me.ColumnSeperator.Enabled = enabled
            Me.lblMetadataColumnType.Enabled = enabled
            Me.optAllColumns.Enabled = enabled
            Me.optSystemColumns.Enabled = enabled
            Me.optCustomColumns.Enabled = enabled
            Me.optSpecificColumns.Enabled = enabled

            EnableMetadataColumnList()
        End Sub

        Private Sub EnableMetadataColumnList()
        End Sub

        Private Sub SelectMetadataColumnList()
            CalledByLoadMetadataColumnList = True

            Dim metadataColumn As MetadataColumn
            Dim index As Integer
            ' SpecificColumns has no case, so choosing it keeps the current ticks for the user to
            ' edit. Example: with SystemColumns, an item whose IsCustomColumn is False is ticked
            ' and a custom one is unticked.
            Select Case _metadataColumnType
                Case Exporting.MetadataColumnType.AllColumns
                    For index = 0 To lstMetadataColumns.Items.Count - 1
                        lstMetadataColumns.SetItemChecked(index, True)
                    Next
                Case Exporting.MetadataColumnType.SystemColumns
                    For index = 0 To lstMetadataColumns.Items.Count - 1
                        metadataColumn = lstMetadataColumns.Items.Item(index)
                        lstMetadataColumns.SetItemChecked(index, Not metadataColumn.IsCustomColumn)
                    Next
                Case Exporting.MetadataColumnType.CustomColumns
                    For index = 0 To lstMetadataColumns.Items.Count - 1
                        metadataColumn = lstMetadataColumns.Items.Item(index)
                        lstMetadataColumns.SetItemChecked(index, metadataColumn.IsCustomColumn)
                    Next
            End Select

            CalledByLoadMetadataColumnList = False
        End Sub

        Private Sub InvalidateMetadataOptions()
            ' The controls fall into two groups: the metadata file and column options follow
            ' CreateMetadataFile, and the date settings follow ExporyPhysicalFile.
            Dim isEnabled As Boolean = Me.CreateMetadataFile
            Me.lblMetadataColumnType.Enabled = isEnabled
            Me.optAllColumns.Enabled = isEnabled
            Me.optSystemColumns.Enabled = isEnabled
            Me.optCustomColumns.Enabled = isEnabled
            Me.optSpecificColumns.Enabled = isEnabled

            Me.lstMetadataColumns.Enabled = isEnabled
            ' IIf evaluates both colours and returns Object. The list turns control-grey when
            ' disabled so it looks inactive.
            Me.lstMetadataColumns.BackColor = IIf( _
                isEnabled, _
                System.Drawing.SystemColors.Window, _
                System.Drawing.SystemColors.Control _
            )
            Me.lblMetadataFileType.Enabled = isEnabled
            Me.optCSV.Enabled = isEnabled
            Me.optMDB.Enabled = isEnabled
            Me.optXLS.Enabled = isEnabled

            isEnabled = Me.ExporyPhysicalFile
            Me.lblFileSystemDateSettings.Enabled = isEnabled
            Me.lblFileSystemDateSettingsDescription.Enabled = isEnabled
            Me.chkSynchronizeCreated.Enabled = isEnabled
            Me.chkSynchronizeModified.Enabled = isEnabled
            Me.lblFileSystemDateSettingsNote.Enabled = isEnabled

        End Sub

        Private Sub MetadataFileTypeCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCSV.CheckedChanged, optMDB.CheckedChanged, optXLS.CheckedChanged
            ' The handler is shared by all three buttons and does not test sender.Checked, so a
            ' button being unchecked also writes its Tag here. Each button's Tag must hold its
            ' MetadataFileType value.
            _metadataFileType = CType(CType(sender, System.Windows.Forms.RadioButton).Tag, Pelvera.XPlica.FileSystem.Exporting.MetadataFileType)
        End Sub

        Private Sub MetadataColumnTypeCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAllColumns.CheckedChanged, optCustomColumns.CheckedChanged, optSystemColumns.CheckedChanged, optSpecificColumns.CheckedChanged
            _metadataColumnType = CType(CType(sender, System.Windows.Forms.RadioButton).Tag, Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType)

            ' The Apply To button is offered only for preset column types and is disabled for a
            ' hand-picked set.
            If _metadataColumnType = Exporting.MetadataColumnType.SpecificColumns Then
                Me.cmdApplyTo.Enabled = False
                EnableMetadataColumnList()
            Else
                Me.cmdApplyTo.Enabled = True
            End If

            ' Re-applies the preset so the ticks match the newly chosen type.
            SelectMetadataColumnList()
        End Sub

        Private Sub cmdApplyTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click
            _applyToDialog.ShowDialog()
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            Dim returnvalue As Boolean = False

            ' A hand-picked selection needs at least one tick. With none, DialogResult stays
            ' unset, so the dialog stays open after the warning.
            If optSpecificColumns.Checked Then
                If lstMetadataColumns.CheckedItems.Count = 0 Then
                    MessageBox.Show("Select atleast one column", "Specify metadata options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    _applyToDialog.LoadList()
                    returnvalue = True
                End If
            Else
                returnvalue = True
            End If

            If returnvalue Then
                ' Setting DialogResult on a modally shown form closes it with OK.
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
            LoadMetadataColumnList()
        End Sub

        Private Sub lstMetadataColumns_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstMetadataColumns.ItemCheck
            ' A user tick or untick while a preset is chosen switches the option to Specific
            ' columns. The flag stops SelectMetadataColumnList's own ticks from doing this.
            If Not CalledByLoadMetadataColumnList AndAlso Not optSpecificColumns.Checked Then
                optSpecificColumns.Checked = True
            End If
        End Sub

#Region "IMetadataTracker Members"
        Protected _actionName As String
        Protected _actionResult As Integer
        Protected _columnName As String
        Protected _metadataRemarks As String
        Public WriteOnly Property ActionName() As String Implements Exporting.IMetadataTracker.ActionName
            Set(ByVal Value As String)
                _actionName = Value
            End Set
        End Property

        Public WriteOnly Property ActionResult() As Integer Implements Exporting.IMetadataTracker.ActionResult
            Set(ByVal Value As Integer)
                _actionResult = Value
            End Set
        End Property

        Public WriteOnly Property ColumnName() As String Implements Exporting.IMetadataTracker.ColumnName
            Set(ByVal Value As String)
                _columnName = Value
            End Set
        End Property

        Public WriteOnly Property MetadataRemarks() As String Implements Exporting.IMetadataTracker.MetadataRemarks
            Set(ByVal Value As String)
                _metadataRemarks = Value
            End Set
        End Property

        Public Sub TrackMetadata() Implements Exporting.IMetadataTracker.TrackMetadata
            ' Only this result value produces a message, and every other value is ignored. The
            ' setters above must be called first, because this method reads their stored fields.
            If _actionResult = -512 Then
                ' This reads the field, not the SelectedColumns property, so the table is not
                ' rebuilt from the list here. If the column is a key, its display name is shown,
                ' for example "remarks - Title" for an internal name mapped to Title.
                If Not _selectedColumns Is Nothing AndAlso _selectedColumns.ContainsKey(_columnName) Then
                    MessageBox.Show(_metadataRemarks & " - " & _selectedColumns(_columnName), "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' Without a matching key, the raw column name is appended instead.
                    MessageBox.Show(_metadataRemarks + " - " + _columnName, "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Sub
#End Region

    End Class
End Namespace
