''' <summary>
''' Deletes the settings database and the Log and History folders beside the running executable when
''' started with the single argument /uninstall; any other command line, or any error, ends
''' silently.
''' </summary>
Module modStartup
    Dim GStrAPPPath As String
    <STAThread()> Public Sub Main()
        On Error GoTo ErrorHandler

        ' Verify number and which command-line arguments were passed
        Dim arrCmdLine() As String
        arrCmdLine = Environment.GetCommandLineArgs()
        ' Index 0 holds the program path, so two entries means exactly one user argument.
        If UBound(arrCmdLine) + 1 <> 2 Then
            Exit Sub
        End If

        Select Case arrCmdLine(1)
            Case "/uninstall"          ' remove XPliCa settings

                ' read GStrAPPPath
                GStrAPPPath = Mid(arrCmdLine(0), 1, InStrRev(arrCmdLine(0), "\"))
                ' The path keeps its trailing backslash, so "C:\App\x.exe" gives "C:\App\".
                If System.IO.File.Exists(GStrAPPPath + "XPlicaGlobalSettings.mdb") Then
                    System.IO.File.Delete(GStrAPPPath + "XPlicaGlobalSettings.mdb")
                End If
                If System.IO.Directory.Exists(GStrAPPPath + "Log") Then
                    ' True removes the folder's files and subfolders as well.
                    System.IO.Directory.Delete(GStrAPPPath + "Log", True)
                End If
                If System.IO.Directory.Exists(GStrAPPPath + "History") Then
                    System.IO.Directory.Delete(GStrAPPPath + "History", True)
                End If
        End Select

' Both a failure and a normal finish reach here and exit without reporting.
ErrorHandler:
Exit Sub

    End Sub
End Module
