// Stand-in for the C runtime and COM start-up of a mixed-mode Windows assembly, which the
// Initializers of parts 004 and 005 call. Under Mono there is nothing to start: each call succeeds.
public static class Module
{
    public static void __crt_dll_initialize() { }

    public static void __crt_dll_terminate() { }

    public static int CoInitialize(int reserved) { return 0; }

    public static int CoInitialize(System.IntPtr reserved) { return 0; }

    public static void CoUninitialize() { }
}
