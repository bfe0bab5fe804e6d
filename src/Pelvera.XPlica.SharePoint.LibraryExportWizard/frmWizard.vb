Partial Class frmWizard

    ''' <summary>
    ''' Friend, so only code in this assembly can create the wizard.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
