Namespace Dialogs
    Partial Class MetadataEntryDialog
        Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        Friend WithEvents ActionPanel As System.Windows.Forms.Panel

        Friend WithEvents cmdCancel As System.Windows.Forms.Button

        Friend WithEvents cmdOK As System.Windows.Forms.Button

        Friend WithEvents MetadataEntryPanel As System.Windows.Forms.Panel

        Friend WithEvents lblMetadataFileType As System.Windows.Forms.Label

        Friend WithEvents optCSV As System.Windows.Forms.RadioButton

        Friend WithEvents optMDB As System.Windows.Forms.RadioButton

        Friend WithEvents cmdApplyTo As System.Windows.Forms.Button

        Friend WithEvents optXLS As System.Windows.Forms.RadioButton

        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

        Friend WithEvents lblFileSystemDateSettingsNote As System.Windows.Forms.Label

        Friend WithEvents lblFileSystemDateSettings As System.Windows.Forms.Label

        Friend WithEvents lblFileSystemDateSettingsDescription As System.Windows.Forms.Label

        Friend WithEvents BannerLabel As System.Windows.Forms.Label

        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox

        Friend WithEvents chkSynchronizeModified As System.Windows.Forms.CheckBox

        Friend WithEvents BannerPanel As System.Windows.Forms.Panel

        Friend WithEvents chkSynchronizeCreated As System.Windows.Forms.CheckBox

        Friend WithEvents MetadataColumnPanel As System.Windows.Forms.Panel

        Friend WithEvents lstMetadataColumns As System.Windows.Forms.CheckedListBox

        Friend WithEvents ColumnSeperator As System.Windows.Forms.GroupBox

        Friend WithEvents optSpecificColumns As System.Windows.Forms.RadioButton

        Friend WithEvents optCustomColumns As System.Windows.Forms.RadioButton

        Friend WithEvents optSystemColumns As System.Windows.Forms.RadioButton

        Friend WithEvents optAllColumns As System.Windows.Forms.RadioButton

        Friend WithEvents lblMetadataColumnType As System.Windows.Forms.Label

        Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.MetadataEntryPanel = New System.Windows.Forms.Panel()
            Me.lblFileSystemDateSettingsNote = New System.Windows.Forms.Label()
            Me.lblFileSystemDateSettingsDescription = New System.Windows.Forms.Label()
            Me.lblFileSystemDateSettings = New System.Windows.Forms.Label()
            Me.GroupBox2 = New System.Windows.Forms.GroupBox()
            Me.chkSynchronizeCreated = New System.Windows.Forms.CheckBox()
            Me.chkSynchronizeModified = New System.Windows.Forms.CheckBox()
            Me.MetadataColumnPanel = New System.Windows.Forms.Panel()
            Me.ColumnSeperator = New System.Windows.Forms.GroupBox()
            Me.lstMetadataColumns = New System.Windows.Forms.CheckedListBox()
            Me.optSpecificColumns = New System.Windows.Forms.RadioButton()
            Me.optCustomColumns = New System.Windows.Forms.RadioButton()
            Me.optSystemColumns = New System.Windows.Forms.RadioButton()
            Me.optAllColumns = New System.Windows.Forms.RadioButton()
            Me.lblMetadataColumnType = New System.Windows.Forms.Label()
            Me.ActionPanel = New System.Windows.Forms.Panel()
            Me.Seperator1 = New System.Windows.Forms.GroupBox()
            Me.cmdApplyTo = New System.Windows.Forms.Button()
            Me.cmdCancel = New System.Windows.Forms.Button()
            Me.cmdOK = New System.Windows.Forms.Button()
            Me.optXLS = New System.Windows.Forms.RadioButton()
            Me.optMDB = New System.Windows.Forms.RadioButton()
            Me.optCSV = New System.Windows.Forms.RadioButton()
            Me.lblMetadataFileType = New System.Windows.Forms.Label()
            Me.BannerPanel = New System.Windows.Forms.Panel()
            Me.BannerLabel = New System.Windows.Forms.Label()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.MetadataEntryPanel.SuspendLayout()
            Me.MetadataColumnPanel.SuspendLayout()
            Me.ActionPanel.SuspendLayout()
            Me.BannerPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'MetadataEntryPanel
            '
            Me.MetadataEntryPanel.Controls.Add(Me.lblFileSystemDateSettingsNote)
            Me.MetadataEntryPanel.Controls.Add(Me.lblFileSystemDateSettingsDescription)
            Me.MetadataEntryPanel.Controls.Add(Me.lblFileSystemDateSettings)
            Me.MetadataEntryPanel.Controls.Add(Me.GroupBox2)
            Me.MetadataEntryPanel.Controls.Add(Me.chkSynchronizeCreated)
            Me.MetadataEntryPanel.Controls.Add(Me.chkSynchronizeModified)
            Me.MetadataEntryPanel.Controls.Add(Me.MetadataColumnPanel)
            Me.MetadataEntryPanel.Controls.Add(Me.ActionPanel)
            Me.MetadataEntryPanel.Controls.Add(Me.optXLS)
            Me.MetadataEntryPanel.Controls.Add(Me.optMDB)
            Me.MetadataEntryPanel.Controls.Add(Me.optCSV)
            Me.MetadataEntryPanel.Controls.Add(Me.lblMetadataFileType)
            Me.MetadataEntryPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MetadataEntryPanel.Location = New System.Drawing.Point(0, 0)
            Me.MetadataEntryPanel.Name = "MetadataEntryPanel"
            Me.MetadataEntryPanel.Size = New System.Drawing.Size(378, 490)
            Me.MetadataEntryPanel.TabIndex = 1
            '
            'lblFileSystemDateSettingsNote
            '
            Me.lblFileSystemDateSettingsNote.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblFileSystemDateSettingsNote.Location = New System.Drawing.Point(9, 408)
            Me.lblFileSystemDateSettingsNote.Name = "lblFileSystemDateSettingsNote"
            Me.lblFileSystemDateSettingsNote.Size = New System.Drawing.Size(360, 42)
            Me.lblFileSystemDateSettingsNote.TabIndex = 10
            Me.lblFileSystemDateSettingsNote.Text = "Note: Retaining original file created date and last modified date options works o" & _
            "n an NTFS file system. In a FAT32 file system, the last modified date alone will" & _
            " be retained as in the source file."
            '
            'lblFileSystemDateSettingsDescription
            '
            Me.lblFileSystemDateSettingsDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblFileSystemDateSettingsDescription.Location = New System.Drawing.Point(9, 327)
            Me.lblFileSystemDateSettingsDescription.Name = "lblFileSystemDateSettingsDescription"
            Me.lblFileSystemDateSettingsDescription.Size = New System.Drawing.Size(360, 30)
            Me.lblFileSystemDateSettingsDescription.TabIndex = 7
            Me.lblFileSystemDateSettingsDescription.Text = "Enable this option if you wish to carry forward Created Date and Last Modified Da" & _
            "te field from the source files."
            '
            'lblFileSystemDateSettings
            '
            Me.lblFileSystemDateSettings.AutoSize = True
            Me.lblFileSystemDateSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblFileSystemDateSettings.Location = New System.Drawing.Point(9, 306)
            Me.lblFileSystemDateSettings.Name = "lblFileSystemDateSettings"
            Me.lblFileSystemDateSettings.Size = New System.Drawing.Size(136, 17)
            Me.lblFileSystemDateSettings.TabIndex = 6
            Me.lblFileSystemDateSettings.Text = "File System Date Settings:"
            '
            'GroupBox2
            '
            Me.GroupBox2.Location = New System.Drawing.Point(9, 297)
            Me.GroupBox2.Name = "GroupBox2"
            Me.GroupBox2.Size = New System.Drawing.Size(363, 3)
            Me.GroupBox2.TabIndex = 5
            Me.GroupBox2.TabStop = False
            '
            'chkSynchronizeCreated
            '
            Me.chkSynchronizeCreated.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.chkSynchronizeCreated.Location = New System.Drawing.Point(129, 363)
            Me.chkSynchronizeCreated.Name = "chkSynchronizeCreated"
            Me.chkSynchronizeCreated.Size = New System.Drawing.Size(177, 18)
            Me.chkSynchronizeCreated.TabIndex = 8
            Me.chkSynchronizeCreated.Text = "Retain original file created date"
            '
            'chkSynchronizeModified
            '
            Me.chkSynchronizeModified.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.chkSynchronizeModified.Location = New System.Drawing.Point(129, 384)
            Me.chkSynchronizeModified.Name = "chkSynchronizeModified"
            Me.chkSynchronizeModified.Size = New System.Drawing.Size(195, 18)
            Me.chkSynchronizeModified.TabIndex = 9
            Me.chkSynchronizeModified.Text = "Retain original file last modified date"
            '
            'MetadataColumnPanel
            '
            Me.MetadataColumnPanel.Controls.Add(Me.ColumnSeperator)
            Me.MetadataColumnPanel.Controls.Add(Me.lstMetadataColumns)
            Me.MetadataColumnPanel.Controls.Add(Me.optSpecificColumns)
            Me.MetadataColumnPanel.Controls.Add(Me.optCustomColumns)
            Me.MetadataColumnPanel.Controls.Add(Me.optSystemColumns)
            Me.MetadataColumnPanel.Controls.Add(Me.optAllColumns)
            Me.MetadataColumnPanel.Controls.Add(Me.lblMetadataColumnType)
            Me.MetadataColumnPanel.DockPadding.Left = 5
            Me.MetadataColumnPanel.Location = New System.Drawing.Point(3, 39)
            Me.MetadataColumnPanel.Name = "MetadataColumnPanel"
            Me.MetadataColumnPanel.Size = New System.Drawing.Size(369, 186)
            Me.MetadataColumnPanel.TabIndex = 0
            '
            'ColumnSeperator
            '
            Me.ColumnSeperator.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.ColumnSeperator.Location = New System.Drawing.Point(5, 183)
            Me.ColumnSeperator.Name = "ColumnSeperator"
            Me.ColumnSeperator.Size = New System.Drawing.Size(364, 3)
            Me.ColumnSeperator.TabIndex = 0
            Me.ColumnSeperator.TabStop = False
            '
            'lstMetadataColumns
            '
            Me.lstMetadataColumns.CheckOnClick = True
            Me.lstMetadataColumns.Location = New System.Drawing.Point(141, 93)
            Me.lstMetadataColumns.Name = "lstMetadataColumns"
            Me.lstMetadataColumns.Size = New System.Drawing.Size(222, 84)
            Me.lstMetadataColumns.TabIndex = 6
            '
            'optSpecificColumns
            '
            Me.optSpecificColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optSpecificColumns.Location = New System.Drawing.Point(126, 69)
            Me.optSpecificColumns.Name = "optSpecificColumns"
            Me.optSpecificColumns.Size = New System.Drawing.Size(183, 18)
            Me.optSpecificColumns.TabIndex = 5
            Me.optSpecificColumns.Tag = "2"
            Me.optSpecificColumns.Text = "Export s&elected columns"
            '
            'optCustomColumns
            '
            Me.optCustomColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optCustomColumns.Location = New System.Drawing.Point(126, 48)
            Me.optCustomColumns.Name = "optCustomColumns"
            Me.optCustomColumns.Size = New System.Drawing.Size(183, 18)
            Me.optCustomColumns.TabIndex = 4
            Me.optCustomColumns.Tag = "1"
            Me.optCustomColumns.Text = "Export &custom columns only"
            '
            'optSystemColumns
            '
            Me.optSystemColumns.Checked = True
            Me.optSystemColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optSystemColumns.Location = New System.Drawing.Point(126, 27)
            Me.optSystemColumns.Name = "optSystemColumns"
            Me.optSystemColumns.Size = New System.Drawing.Size(183, 18)
            Me.optSystemColumns.TabIndex = 3
            Me.optSystemColumns.TabStop = True
            Me.optSystemColumns.Tag = "4"
            Me.optSystemColumns.Text = "Export &system columns only"
            '
            'optAllColumns
            '
            Me.optAllColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optAllColumns.Location = New System.Drawing.Point(126, 6)
            Me.optAllColumns.Name = "optAllColumns"
            Me.optAllColumns.Size = New System.Drawing.Size(183, 18)
            Me.optAllColumns.TabIndex = 2
            Me.optAllColumns.Tag = "5"
            Me.optAllColumns.Text = "Export a&ll columns"
            '
            'lblMetadataColumnType
            '
            Me.lblMetadataColumnType.AutoSize = True
            Me.lblMetadataColumnType.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblMetadataColumnType.Location = New System.Drawing.Point(6, 6)
            Me.lblMetadataColumnType.Name = "lblMetadataColumnType"
            Me.lblMetadataColumnType.Size = New System.Drawing.Size(98, 17)
            Me.lblMetadataColumnType.TabIndex = 1
            Me.lblMetadataColumnType.Text = "Metadata &Settings:"
            '
            'ActionPanel
            '
            Me.ActionPanel.Controls.Add(Me.Seperator1)
            Me.ActionPanel.Controls.Add(Me.cmdApplyTo)
            Me.ActionPanel.Controls.Add(Me.cmdCancel)
            Me.ActionPanel.Controls.Add(Me.cmdOK)
            Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.ActionPanel.Location = New System.Drawing.Point(0, 452)
            Me.ActionPanel.Name = "ActionPanel"
            Me.ActionPanel.Size = New System.Drawing.Size(378, 38)
            Me.ActionPanel.TabIndex = 11
            '
            'Seperator1
            '
            Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
            Me.Seperator1.Location = New System.Drawing.Point(0, 0)
            Me.Seperator1.Name = "Seperator1"
            Me.Seperator1.Size = New System.Drawing.Size(378, 4)
            Me.Seperator1.TabIndex = 0
            Me.Seperator1.TabStop = False
            '
            'cmdApplyTo
            '
            Me.cmdApplyTo.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdApplyTo.Location = New System.Drawing.Point(5, 9)
            Me.cmdApplyTo.Name = "cmdApplyTo"
            Me.cmdApplyTo.TabIndex = 1
            Me.cmdApplyTo.Text = "&Apply To..."
            '
            'cmdCancel
            '
            Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdCancel.Location = New System.Drawing.Point(296, 9)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.TabIndex = 3
            Me.cmdCancel.Text = "&Cancel"
            '
            'cmdOK
            '
            Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdOK.Location = New System.Drawing.Point(216, 9)
            Me.cmdOK.Name = "cmdOK"
            Me.cmdOK.TabIndex = 2
            Me.cmdOK.Text = "&OK"
            '
            'optXLS
            '
            Me.optXLS.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optXLS.Location = New System.Drawing.Point(129, 273)
            Me.optXLS.Name = "optXLS"
            Me.optXLS.Size = New System.Drawing.Size(183, 18)
            Me.optXLS.TabIndex = 4
            Me.optXLS.Tag = "3"
            Me.optXLS.Text = "XLS (Microsoft Excel)"
            '
            'optMDB
            '
            Me.optMDB.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optMDB.Location = New System.Drawing.Point(129, 252)
            Me.optMDB.Name = "optMDB"
            Me.optMDB.Size = New System.Drawing.Size(183, 18)
            Me.optMDB.TabIndex = 3
            Me.optMDB.Tag = "2"
            Me.optMDB.Text = "MDB (Microsoft Access)"
            '
            'optCSV
            '
            Me.optCSV.Checked = True
            Me.optCSV.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.optCSV.Location = New System.Drawing.Point(129, 231)
            Me.optCSV.Name = "optCSV"
            Me.optCSV.Size = New System.Drawing.Size(183, 18)
            Me.optCSV.TabIndex = 2
            Me.optCSV.TabStop = True
            Me.optCSV.Tag = "1"
            Me.optCSV.Text = "CSV (Comma delimited)"
            '
            'lblMetadataFileType
            '
            Me.lblMetadataFileType.AutoSize = True
            Me.lblMetadataFileType.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblMetadataFileType.Location = New System.Drawing.Point(9, 231)
            Me.lblMetadataFileType.Name = "lblMetadataFileType"
            Me.lblMetadataFileType.Size = New System.Drawing.Size(114, 17)
            Me.lblMetadataFileType.TabIndex = 1
            Me.lblMetadataFileType.Text = "&Metadata File Format:"
            '
            'BannerPanel
            '
            Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
            Me.BannerPanel.Controls.Add(Me.BannerLabel)
            Me.BannerPanel.Controls.Add(Me.GroupBox1)
            Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
            Me.BannerPanel.Name = "BannerPanel"
            Me.BannerPanel.Size = New System.Drawing.Size(378, 36)
            Me.BannerPanel.TabIndex = 0
            '
            'BannerLabel
            '
            Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            Me.BannerLabel.Location = New System.Drawing.Point(5, 6)
            Me.BannerLabel.Name = "BannerLabel"
            Me.BannerLabel.Size = New System.Drawing.Size(365, 26)
            Me.BannerLabel.TabIndex = 0
            Me.BannerLabel.Text = "Select metadata columns to export and specify file format"
            '
            'GroupBox1
            '
            Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.GroupBox1.Location = New System.Drawing.Point(0, 33)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(378, 3)
            Me.GroupBox1.TabIndex = 1
            Me.GroupBox1.TabStop = False
            '
            'MetadataEntryDialog
            '
            Me.AcceptButton = Me.cmdOK
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
            Me.CancelButton = Me.cmdCancel
            Me.ClientSize = New System.Drawing.Size(378, 490)
            Me.Controls.Add(Me.BannerPanel)
            Me.Controls.Add(Me.MetadataEntryPanel)
            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "MetadataEntryDialog"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Select metadata options"
            Me.MetadataEntryPanel.ResumeLayout(False)
            Me.MetadataColumnPanel.ResumeLayout(False)
            Me.ActionPanel.ResumeLayout(False)
            Me.BannerPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class
End Namespace
