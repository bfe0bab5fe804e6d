' Meets the persistence-storage contract by reporting stored data as valid without checking, and
' by creating or upgrading storage through an ExportManager's VerifyDatabase call on the global
' settings database in the current working directory.
Imports Pelvera.Application
Imports Pelvera.XPlica.SharePoint.Exporting

Public Class PersistanceStorage
    Implements IPersistanceStorage

    Public Function CheckPersistance() As PersistanceCheckResult Implements Pelvera.XPlica.IPersistanceStorage.CheckPersistance
        Return PersistanceCheckResult.DataValid
    End Function

    Public Sub CreatePersistance() Implements Pelvera.XPlica.IPersistanceStorage.CreatePersistance
        Dim _expMgr As New ExportManager(System.Environment.CurrentDirectory, "XPlicaGlobalSettings.mdb")
        _expMgr.VerifyDatabase()

        _expMgr = Nothing
    End Sub

    Public Sub UpgradePersistance() Implements Pelvera.XPlica.IPersistanceStorage.UpgradePersistance
        ' Upgrading reuses creation, so both paths run the same database verification.
        Me.CreatePersistance()
    End Sub
End Class
