Partial Class ColumnSettings
    Inherits WizardPage

    Friend WithEvents GrdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ColumnSettings))
        Me.GrdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.ActionButton = New System.Windows.Forms.Button
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrdDetails
        '
        Me.GrdDetails.DataSource = Nothing
        Me.GrdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdDetails.Location = New System.Drawing.Point(0, 0)
        Me.GrdDetails.Name = "GrdDetails"
        Me.GrdDetails.OcxState = CType(resources.GetObject("GrdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdDetails.Size = New System.Drawing.Size(534, 184)
        Me.GrdDetails.TabIndex = 12
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.ActionButton)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 184)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(534, 30)
        Me.pnlButtons.TabIndex = 13
        '
        'ActionButton
        '
        Me.ActionButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ActionButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ActionButton.Location = New System.Drawing.Point(459, 6)
        Me.ActionButton.Name = "ActionButton"
        Me.ActionButton.TabIndex = 9
        Me.ActionButton.Text = "&Edit"
        '
        'ColumnSettings
        '
        Me.Controls.Add(Me.GrdDetails)
        Me.Controls.Add(Me.pnlButtons)
        Me.Name = "ColumnSettings"
        Me.ViewDescription = "Select metadata columns to export."
        Me.ViewTitle = "Specify column settings"
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
