<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SummaryPage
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

    Friend WithEvents GrdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents pnlSummary As System.Windows.Forms.Panel
    Friend WithEvents lblFileSettings As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents txtFileSetting As System.Windows.Forms.TextBox
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SummaryPage))
        Me.GrdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.pnlSummary = New System.Windows.Forms.Panel
        Me.lblFileSettings = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.txtFileSetting = New System.Windows.Forms.TextBox
        Me.txtTaskName = New System.Windows.Forms.TextBox
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSummary.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrdDetails
        '
        Me.GrdDetails.DataSource = Nothing
        Me.GrdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdDetails.Location = New System.Drawing.Point(0, 50)
        Me.GrdDetails.Name = "GrdDetails"
        Me.GrdDetails.OcxState = CType(resources.GetObject("GrdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdDetails.Size = New System.Drawing.Size(534, 164)
        Me.GrdDetails.TabIndex = 1
        '
        'pnlSummary
        '
        Me.pnlSummary.Controls.Add(Me.txtTaskName)
        Me.pnlSummary.Controls.Add(Me.txtFileSetting)
        Me.pnlSummary.Controls.Add(Me.lblFileSettings)
        Me.pnlSummary.Controls.Add(Me.lblTaskName)
        Me.pnlSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSummary.Location = New System.Drawing.Point(0, 0)
        Me.pnlSummary.Name = "pnlSummary"
        Me.pnlSummary.Size = New System.Drawing.Size(534, 50)
        Me.pnlSummary.TabIndex = 0
        '
        'lblFileSettings
        '
        Me.lblFileSettings.Location = New System.Drawing.Point(0, 29)
        Me.lblFileSettings.Name = "lblFileSettings"
        Me.lblFileSettings.Size = New System.Drawing.Size(64, 14)
        Me.lblFileSettings.TabIndex = 2
        Me.lblFileSettings.Text = "File setting: "
        '
        'lblTaskName
        '
        Me.lblTaskName.Location = New System.Drawing.Point(0, 5)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(64, 14)
        Me.lblTaskName.TabIndex = 0
        Me.lblTaskName.Text = "Task Name:"
        '
        'txtFileSetting
        '
        Me.txtFileSetting.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileSetting.Location = New System.Drawing.Point(66, 26)
        Me.txtFileSetting.Name = "txtFileSetting"
        Me.txtFileSetting.ReadOnly = True
        Me.txtFileSetting.Size = New System.Drawing.Size(464, 21)
        Me.txtFileSetting.TabIndex = 3
        Me.txtFileSetting.Text = ""
        '
        'txtTaskName
        '
        Me.txtTaskName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTaskName.Location = New System.Drawing.Point(66, 2)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.ReadOnly = True
        Me.txtTaskName.Size = New System.Drawing.Size(464, 21)
        Me.txtTaskName.TabIndex = 1
        Me.txtTaskName.Text = ""
        '
        'SummaryPage
        '
        Me.Controls.Add(Me.GrdDetails)
        Me.Controls.Add(Me.pnlSummary)
        Me.Name = "SummaryPage"
        Me.ViewDescription = "Task summary information is shown below. To change any of the settings, click Bac" & _
            "k button. To continue with the export, click Finish button."
        Me.ViewTitle = "View summary"
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSummary.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
