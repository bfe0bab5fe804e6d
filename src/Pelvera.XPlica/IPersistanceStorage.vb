''' <summary>
''' What the check of a part's stored settings found.
''' </summary>
Public Enum PersistanceCheckResult
    ''' <summary>The settings store is there and usable.</summary>
    DataValid = 0
    ''' <summary>The tables of the settings store have to be created.</summary>
    CreateDatabaseTable = 1
End Enum

''' <summary>
''' The settings store of one part: checked, created or upgraded at start.
''' </summary>
Public Interface IPersistanceStorage
    Function CheckPersistance() As PersistanceCheckResult
    Sub CreatePersistance()
    Sub UpgradePersistance()
End Interface
