' Starts XPlica as "XPlica.exe <task>" does, after granting a licence in this process.
Module LicensedStart
    <System.STAThread()> Sub Main()
        Pelvera.Windows.Stubs.LicenseStore.GrantLicenseForTests("Single License", "Single License", "Test licence.", "Tester", Today, 0, -1)
        XPlica.modStartup.Start(System.Environment.GetCommandLineArgs())
    End Sub
End Module
