' Connects the export wizard's storage to the persistence contract. CheckPersistance always
' reports that a database table must be created, and CreatePersistance delegates table creation to
' a WizardModel built for the given database path or for XPlicaGlobalSettings.mdb. Upgrading does
' nothing.
#Region " Imports "

Imports System

#End Region ' Imports

Public Class PersistanceStorage
    Implements IPersistanceStorage

#Region " Constructor "

    Sub New()
        libWizardModel = New WizardModel("XPlicaGlobalSettings.mdb")

    End Sub

    Sub New(ByVal databaseFullPath As String)
        libWizardModel = New WizardModel(databaseFullPath)

    End Sub

#End Region ' Constructor

#Region " Variables "

    Private libWizardModel As WizardModel

#End Region ' Variables

#Region " Functions/Procedures "

    Public Function CheckPersistance() As PersistanceCheckResult Implements Pelvera.XPlica.IPersistanceStorage.CheckPersistance
        Return PersistanceCheckResult.CreateDatabaseTable

    End Function

    Public Sub CreatePersistance() Implements Pelvera.XPlica.IPersistanceStorage.CreatePersistance
        libWizardModel.CheckAndCreateTables()
        libWizardModel = Nothing

    End Sub

    Public Sub UpgradePersistance() Implements Pelvera.XPlica.IPersistanceStorage.UpgradePersistance
    End Sub

#End Region ' Functions/Procedures 

End Class
