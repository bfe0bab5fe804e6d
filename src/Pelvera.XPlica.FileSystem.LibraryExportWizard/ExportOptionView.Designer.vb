Partial Class ExportOptionView

    Friend WithEvents optPhysicalAndMetadata As System.Windows.Forms.RadioButton
    Friend WithEvents optPhysicalOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optMetadataOnly As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label

#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.optPhysicalAndMetadata = New System.Windows.Forms.RadioButton
        Me.optPhysicalOnly = New System.Windows.Forms.RadioButton
        Me.optMetadataOnly = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Export Option :"
        '
        'optPhysicalAndMetadata
        '
        Me.optPhysicalAndMetadata.Checked = True
        Me.optPhysicalAndMetadata.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optPhysicalAndMetadata.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.optPhysicalAndMetadata.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.optPhysicalAndMetadata.Location = New System.Drawing.Point(20, 32)
        Me.optPhysicalAndMetadata.Name = "optPhysicalAndMetadata"
        Me.optPhysicalAndMetadata.Size = New System.Drawing.Size(320, 16)
        Me.optPhysicalAndMetadata.TabIndex = 1
        Me.optPhysicalAndMetadata.TabStop = True
        Me.optPhysicalAndMetadata.Tag = "1"
        Me.optPhysicalAndMetadata.Text = "&Export both physical files and metadata"
        '
        'optPhysicalOnly
        '
        Me.optPhysicalOnly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optPhysicalOnly.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.optPhysicalOnly.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.optPhysicalOnly.Location = New System.Drawing.Point(20, 76)
        Me.optPhysicalOnly.Name = "optPhysicalOnly"
        Me.optPhysicalOnly.Size = New System.Drawing.Size(320, 16)
        Me.optPhysicalOnly.TabIndex = 2
        Me.optPhysicalOnly.Tag = "2"
        Me.optPhysicalOnly.Text = "Export &physical files only"
        '
        'optMetadataOnly
        '
        Me.optMetadataOnly.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optMetadataOnly.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Bold)
        Me.optMetadataOnly.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.optMetadataOnly.Location = New System.Drawing.Point(20, 120)
        Me.optMetadataOnly.Name = "optMetadataOnly"
        Me.optMetadataOnly.Size = New System.Drawing.Size(320, 16)
        Me.optMetadataOnly.TabIndex = 3
        Me.optMetadataOnly.Tag = "3"
        Me.optMetadataOnly.Text = "Export &metadata only"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(35, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(497, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Export source files and its associated metadata to a local system or network share."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(35, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(497, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Export source files to a local system or network share. Metadata will not be exported."
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(35, 140)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(497, 32)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Export metadata for source files to a local system or network share. Physical files will not be exported."
        '
        'ExportOptionView
        '
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.optMetadataOnly)
        Me.Controls.Add(Me.optPhysicalOnly)
        Me.Controls.Add(Me.optPhysicalAndMetadata)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ExportOptionView"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
