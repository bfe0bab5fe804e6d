Imports System.Diagnostics
Imports System.IO
Imports Xunit

' Part 001: Cleanup.exe /uninstall removes the settings database and the Log and History folders
' of its folder (the current one under Mono, whose program path holds no backslash).
Public Class CleanupTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets its own uniquely named temporary folder, so the xUnit instance
    ''' made for each test never shares files with another.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "CleanupTests" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Seeds the folder with the three items that /uninstall must remove. Log and History each hold
    ''' a file, so they only disappear if they are removed together with their contents.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(folder, "Log"))
        Directory.CreateDirectory(Path.Combine(folder, "History"))
        File.WriteAllText(Path.Combine(folder, "Log", "run.txt"), "x")
        File.WriteAllText(Path.Combine(folder, "History", "run.txt"), "x")
        File.WriteAllText(Path.Combine(folder, "XPlicaGlobalSettings.mdb"), "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    Private Sub RunCleanup(ByVal arguments As String)
        ' Runs Cleanup.exe from the test output folder under mono, quoting its path so spaces
        ' survive. The temporary folder is the working directory because that is the folder the
        ' program cleans.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Cleanup.exe") & """ " & arguments)
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        Using cleanup As Process = Process.Start(info)
            ' Fails the test instead of hanging if the process has not exited within 60 seconds.
            Assert.True(cleanup.WaitForExit(60000))
        End Using
    End Sub

    ''' <summary>
    ''' Reports whether the database, Log and History still exist, in that order, as strings, so a
    ''' failing assertion shows all three at once.
    ''' </summary>
    Private Function Left() As String()
        Return {File.Exists(Path.Combine(folder, "XPlicaGlobalSettings.mdb")).ToString(), Directory.Exists(Path.Combine(folder, "Log")).ToString(), Directory.Exists(Path.Combine(folder, "History")).ToString()}
    End Function

    <Fact>
    Public Sub UninstallDeletesSettingsLogAndHistory()
        RunCleanup("/uninstall")
        Assert.Equal({"False", "False", "False"}, Left())
    End Sub

    <Fact>
    Public Sub OtherArgumentsLeaveEverything()
        ' The switch must match exactly: no argument, another switch, the upper-case switch and a
        ' trailing extra word all leave everything in place. Each run sees what the previous run
        ' left.
        For Each arguments As String In {"", "/install", "/UNINSTALL", "/uninstall extra"}
            RunCleanup(arguments)
            Assert.Equal({"True", "True", "True"}, Left())
        Next
    End Sub
End Class
