Imports Pelvera.Windows.Stubs

''' <summary>
''' How many files the licence lets each kind of task export. Without a licence, or after its
''' period, none; a licence without a file limit lets every file through. The counts are kept by
''' the licence store.
''' </summary>
Public NotInheritable Class EvalRestrictor

    Private Sub New()
    End Sub

    ''' <summary>True while the licence lets one more file of this kind of task be exported.</summary>
    Public Shared ReadOnly Property CanAllowFileExport(ByVal taskType As TaskType) As Boolean
        Get
            Return GetAllowedFilesCount(taskType) > 0
        End Get
    End Property

    ''' <summary>Files this kind of task may still export; Integer.MaxValue when unlimited.</summary>
    Public Shared Function GetAllowedFilesCount(ByVal taskType As TaskType) As Integer
        Dim license As LicenseInfo = LicenseStore.Current
        If license Is Nothing OrElse Common.Product.IsEvalPeriodExpired Then Return 0
        If license.MaxFilesPerTaskType < 0 Then Return Integer.MaxValue
        Return Math.Max(0, license.MaxFilesPerTaskType - LicenseStore.GetExportedFilesCount(CInt(taskType)))
    End Function

    ''' <summary>Files the licence lets each kind of task export in all; -1 when unlimited, 0 without a licence.</summary>
    Public Shared Function GetMaxAllowedFilesCount(ByVal taskType As TaskType) As Integer
        Dim license As LicenseInfo = LicenseStore.Current
        If license Is Nothing Then Return 0
        Return license.MaxFilesPerTaskType
    End Function

    ''' <summary>Counts one exported file of this kind of task.</summary>
    Public Shared Sub IncrementExportedFilesCount(ByVal taskType As TaskType)
        LicenseStore.IncrementExportedFilesCount(CInt(taskType))
    End Sub

End Class
