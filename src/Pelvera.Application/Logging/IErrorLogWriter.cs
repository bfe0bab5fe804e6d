/*
 * Defines the contract for writing error entries to a log, with settable location, product,
 * version and header details, and four WriteToLog overloads that each report success as a bool.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Management;


namespace Pelvera.Application.Logging
{
    public interface IErrorLogWriter
    {
        string ErrorLogPath { get; set; }
        /// <summary>
        /// Read-only, unlike ErrorLogPath; implementers supply its value.
        /// </summary>
        string ErrorLogFile { get; }
        string ProductName { get; set; }
        string ProductLongName { get; set; }
        string Version { get; set; }
        ArrayList LogHeaders { get; set; }

        /// <summary>
        /// Each bool result is marshaled as a one-byte value for unmanaged callers.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        bool WriteToLog(string moduleName, string functionName, string errorLineNo, string errorNo, string description, params object[] errorMessages);
        [return: MarshalAs(UnmanagedType.U1)]
        bool WriteToLog(string moduleName, string functionName, params object[] errorMessages);
        [return: MarshalAs(UnmanagedType.U1)]
        bool WriteToLog(string moduleName, string functionName, Exception ex);
        [return: MarshalAs(UnmanagedType.U1)]
        bool WriteToLog(string moduleName, string functionName, string errorMessage);
    }
}
