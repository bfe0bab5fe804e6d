Imports Pelvera.Application.Logging

''' <summary>
''' Writes to the program's error log, when the program has opened one.
''' </summary>
Friend Module ErrorLog

    Friend Sub WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal ParamArray errorMessages() As Object)
        If ErrorLogger.ActiveErrorLogWriter IsNot Nothing Then
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(moduleName, functionName, errorMessages)
        End If
    End Sub

End Module
