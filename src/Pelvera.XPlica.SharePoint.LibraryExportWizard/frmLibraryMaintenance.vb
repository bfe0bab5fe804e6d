Imports Pelvera.SharePoint.Browsing

''' <summary>
''' OK, Export Settings and toolbar buttons start disabled in the designer.
''' </summary>
Friend Class frmLibraryMaintenance
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

End Class
