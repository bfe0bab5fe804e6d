<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemsToExport
    Inherits Pelvera.XPlica.SharePoint.LibraryExportWizard.WizardPage

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents GrdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ItemsToExport))
        Me.AddButton = New System.Windows.Forms.Button
        Me.GrdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.AddButton.Location = New System.Drawing.Point(414, 6)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(120, 23)
        Me.AddButton.TabIndex = 7
        Me.AddButton.Text = "&Add / Edit"
        '
        'GrdDetails
        '
        Me.GrdDetails.DataSource = Nothing
        Me.GrdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdDetails.Location = New System.Drawing.Point(0, 0)
        Me.GrdDetails.Name = "GrdDetails"
        Me.GrdDetails.OcxState = CType(resources.GetObject("GrdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdDetails.Size = New System.Drawing.Size(534, 184)
        Me.GrdDetails.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.AddButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 184)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(534, 30)
        Me.Panel1.TabIndex = 10
        '
        'ItemsToExport
        '
        Me.Controls.Add(Me.GrdDetails)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ItemsToExport"
        Me.ViewDescription = "Select a library, folders or files to export by clicking 'Add' button. Click 'Rem" & _
            "ove' button to remove the selected items from the task."
        Me.ViewTitle = "Select items"
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
