''' <summary>
''' How a run of an export task ended.
''' </summary>
Public Enum RunTaskResult
    Success = 0
    Failed = 1
    Cancelled = 2
    ''' <summary>The run stopped because the licence allows no more exported files.</summary>
    EvalLimitReached = 3
End Enum
