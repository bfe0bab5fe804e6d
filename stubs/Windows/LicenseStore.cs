// Stand-in for the licence files the program reads its licence from. This machine has none, so
// the store always answers "no licence": nothing read at start, no file, setting, date,
// environment variable or class changes that. Only a test may grant a licence, by calling
// GrantLicenseForTests in its own process; it lasts until RevokeLicenseForTests or the process ends.
using System;
using System.Collections.Generic;

namespace Pelvera.Windows.Stubs
{
    /// <summary>What the store answers about the licence; Type is "" when there is none.</summary>
    public sealed class LicenseInfo
    {
        internal LicenseInfo(string type, string displayName, string description, string customerName,
                             DateTime startDate, int totalDays, int maxFilesPerTaskType)
        {
            Type = type;
            DisplayName = displayName;
            Description = description;
            CustomerName = customerName;
            StartDate = startDate;
            TotalDays = totalDays;
            MaxFilesPerTaskType = maxFilesPerTaskType;
        }

        public string Type { get; private set; }
        public string DisplayName { get; private set; }
        public string Description { get; private set; }
        public string CustomerName { get; private set; }
        /// <summary>First day of the licence period.</summary>
        public DateTime StartDate { get; private set; }
        /// <summary>Length of the licence period in days; 0 when the period does not end.</summary>
        public int TotalDays { get; private set; }
        /// <summary>Files one kind of task may export under this licence; -1 when unlimited.</summary>
        public int MaxFilesPerTaskType { get; private set; }
    }

    public static class LicenseStore
    {
        private static readonly object sync = new object();
        private static LicenseInfo granted;
        private static readonly Dictionary<int, int> exportedFiles = new Dictionary<int, int>();

        /// <summary>The licence held, or null: without a test's grant there is never one.</summary>
        public static LicenseInfo Current
        {
            get { lock (sync) { return granted; } }
        }

        /// <summary>Files exported so far under the licence by tasks of one kind.</summary>
        public static int GetExportedFilesCount(int taskKind)
        {
            lock (sync)
            {
                int count;
                return exportedFiles.TryGetValue(taskKind, out count) ? count : 0;
            }
        }

        /// <summary>Counts one more exported file for a kind of task; nothing without a licence.</summary>
        public static void IncrementExportedFilesCount(int taskKind)
        {
            lock (sync)
            {
                if (granted == null) return;
                exportedFiles[taskKind] = GetExportedFilesCount(taskKind) + 1;
            }
        }

        /// <summary>
        /// For tests only: grants a licence to this process, with its counts at zero.
        /// </summary>
        public static void GrantLicenseForTests(string type, string displayName, string description, string customerName,
                                                DateTime startDate, int totalDays, int maxFilesPerTaskType)
        {
            lock (sync)
            {
                granted = new LicenseInfo(type, displayName, description, customerName, startDate, totalDays, maxFilesPerTaskType);
                exportedFiles.Clear();
            }
        }

        /// <summary>For tests only: takes back a licence granted by GrantLicenseForTests.</summary>
        public static void RevokeLicenseForTests()
        {
            lock (sync)
            {
                granted = null;
                exportedFiles.Clear();
            }
        }
    }
}
