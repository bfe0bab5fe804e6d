// Stand-in for the COM job scheduler that the program creates with
// CreateObject("VSSSCHEDULEMGR.JobScheduler"), a wrapper of the Windows Task Scheduler. This one
// keeps the jobs in the file ScheduledJobs.xml in the program's folder and reports them back
// (schedule text, next run time); it runs nothing. Mono's CreateObject finds this class by its
// ProgId among the loaded assemblies, so the assembly must be loaded before that call.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml.Serialization;

namespace Pelvera.Windows.Stubs
{
    [ComVisible(true)]
    [Guid("5C6F0B8E-2D41-4E7A-9C53-0A1B7E2F4D90")]
    [ProgId("VSSSCHEDULEMGR.JobScheduler")]
    [ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class JobScheduler
    {
        private static readonly object sync = new object();

        /// <summary>The handle string the program sets before its calls; kept as given.</summary>
        public string ScheduleHandle { get; set; }

        /// <summary>The file that holds the jobs, in the program's folder.</summary>
        public static string JobsFile
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ScheduledJobs.xml"); }
        }

        /// <summary>A new job of that name; nothing is stored until its Save.</summary>
        public ScheduledJob AddTask(string name)
        {
            return new ScheduledJob { Name = name, Enabled = true, DaysInterval = 1, WeeksInterval = 1 };
        }

        /// <summary>The stored job of that name (case ignored), or null.</summary>
        public ScheduledJob EditTask(string name)
        {
            return Find(name);
        }

        /// <summary>The stored job of that name (case ignored), or null.</summary>
        public ScheduledJob Job(string name)
        {
            return Find(name);
        }

        /// <summary>Removes the stored job of that name; false when there was none.</summary>
        public bool DeleteTask(string name)
        {
            lock (sync)
            {
                List<ScheduledJob> jobs = Load();
                int removed = jobs.RemoveAll(j => string.Equals(j.Name, name, StringComparison.OrdinalIgnoreCase));
                if (removed > 0)
                {
                    Store(jobs);
                }
                return removed > 0;
            }
        }

        private static ScheduledJob Find(string name)
        {
            lock (sync)
            {
                return Load().Find(j => string.Equals(j.Name, name, StringComparison.OrdinalIgnoreCase));
            }
        }

        /// <summary>Stores a job, replacing one of the same name.</summary>
        internal static void Save(ScheduledJob job)
        {
            lock (sync)
            {
                List<ScheduledJob> jobs = Load();
                jobs.RemoveAll(j => string.Equals(j.Name, job.Name, StringComparison.OrdinalIgnoreCase));
                jobs.Add(job);
                Store(jobs);
            }
        }

        private static XmlSerializer Serializer
        {
            get { return new XmlSerializer(typeof(List<ScheduledJob>), new XmlRootAttribute("ScheduledJobs")); }
        }

        private static List<ScheduledJob> Load()
        {
            string path = JobsFile;
            if (!File.Exists(path))
            {
                return new List<ScheduledJob>();
            }
            using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                return (List<ScheduledJob>)Serializer.Deserialize(stream);
            }
        }

        private static void Store(List<ScheduledJob> jobs)
        {
            string path = JobsFile;
            string temporary = path + ".tmp";
            using (FileStream stream = new FileStream(temporary, FileMode.Create, FileAccess.Write, FileShare.None))
            {
                Serializer.Serialize(stream, jobs);
            }
            if (File.Exists(path))
            {
                File.Delete(path);
            }
            File.Move(temporary, path);
        }
    }

    /// <summary>How a job is started, in the order of the program's schedule choices.</summary>
    public enum JobTriggerType
    {
        Daily = 0,
        Weekly = 1,
        Monthly = 2,
        MonthlyDayOfWeek = 3,
        Once = 4,
        AtSystemStart = 5,
        AtLogon = 6,
        WhenIdle = 7
    }

    /// <summary>One job of the scheduler: what it starts, as whom, and when.</summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class ScheduledJob
    {
        private static readonly string[] WeekPartNames = { "first", "second", "third", "fourth", "last" };

        public string Name { get; set; }
        public string Account { get; set; }
        public string Comment { get; set; }
        /// <summary>Who made the job; the program writes its name here to tell its own jobs.</summary>
        public string Creator { get; set; }
        public string ApplicationName { get; set; }
        public string Parameters { get; set; }
        public string WorkingDirectory { get; set; }
        public bool Enabled { get; set; }

        public JobTriggerType TriggerType { get; set; }
        public DateTime StartDate { get; set; }
        /// <summary>Time of day, "HH:mm".</summary>
        public string StartTime { get; set; }
        public bool HasEndDate { get; set; }
        public DateTime EndDate { get; set; }
        public int DaysInterval { get; set; }
        public int WeeksInterval { get; set; }
        /// <summary>English day names joined by "|", e.g. "SUNDAY | MONDAY".</summary>
        public string WeekDays { get; set; }
        public int DayOfMonth { get; set; }
        /// <summary>0 to 4: first, second, third, fourth, last.</summary>
        public int WeekOfMonth { get; set; }
        /// <summary>0 to 6: Monday to Sunday.</summary>
        public int DayOfWeek { get; set; }
        /// <summary>English month names joined by "|"; empty means every month.</summary>
        public string Months { get; set; }
        public int IdleMinutes { get; set; }
        /// <summary>Minutes between repeats within a run day; 0 when the job does not repeat.</summary>
        public int RepeatMinutes { get; set; }
        public int RepeatDurationMinutes { get; set; }

        /// <summary>The scheduler here runs nothing, so a job has no last run.</summary>
        [XmlIgnore]
        public string LastRunTime
        {
            get { return "Never"; }
        }

        [XmlIgnore]
        public string Status
        {
            get { return Enabled ? "The task has not yet run." : "The task is disabled."; }
        }

        [XmlIgnore]
        public string NextRunTime
        {
            get
            {
                if (!Enabled) return "Disabled";
                switch (TriggerType)
                {
                    case JobTriggerType.AtSystemStart: return "At system startup";
                    case JobTriggerType.AtLogon: return "At logon time";
                    case JobTriggerType.WhenIdle: return "When idle";
                }
                DateTime? next = NextRun(DateTime.Now);
                return next.HasValue ? next.Value.ToString("g", CultureInfo.CurrentCulture) : "Never";
            }
        }

        /// <summary>Account and password the job runs under; the password is not kept.</summary>
        public void SetAccountInformation(string account, string password)
        {
            Account = account;
        }

        public void Save()
        {
            JobScheduler.Save(this);
        }

        /// <summary>The job's schedules as text; nextRunTime receives the next run time.</summary>
        public string[] GetSchedules(ref object nextRunTime)
        {
            nextRunTime = NextRunTime;
            return new[] { Describe() };
        }

        private TimeSpan TimeOfDay
        {
            get
            {
                DateTime time;
                if (DateTime.TryParseExact(StartTime ?? "", "HH:mm", CultureInfo.InvariantCulture, DateTimeStyles.None, out time))
                {
                    return time.TimeOfDay;
                }
                return TimeSpan.Zero;
            }
        }

        private static DateTime Parse(string value)
        {
            return DateTime.Parse(value, CultureInfo.InvariantCulture);
        }

        private bool IsMonthSelected(int month)
        {
            if (string.IsNullOrEmpty(Months)) return true;
            string name = CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(month);
            foreach (string part in Months.Split('|'))
            {
                if (string.Equals(part.Trim(), name, StringComparison.OrdinalIgnoreCase)) return true;
            }
            return false;
        }

        private bool IsWeekDaySelected(System.DayOfWeek day)
        {
            string name = CultureInfo.InvariantCulture.DateTimeFormat.GetDayName(day);
            foreach (string part in (WeekDays ?? "").Split('|'))
            {
                if (string.Equals(part.Trim(), name, StringComparison.OrdinalIgnoreCase)) return true;
            }
            return false;
        }

        /// <summary>Day WeekOfMonth/DayOfWeek of a month, e.g. the last Friday.</summary>
        private DateTime DayOfWeekInMonth(int year, int month)
        {
            System.DayOfWeek wanted = (System.DayOfWeek)((DayOfWeek + 1) % 7);
            if (WeekOfMonth >= 4)
            {
                DateTime last = new DateTime(year, month, DateTime.DaysInMonth(year, month));
                while (last.DayOfWeek != wanted) last = last.AddDays(-1);
                return last;
            }
            DateTime first = new DateTime(year, month, 1);
            while (first.DayOfWeek != wanted) first = first.AddDays(1);
            return first.AddDays(7 * WeekOfMonth);
        }

        /// <summary>The first start at or after the given time, or null when there is none.</summary>
        public DateTime? NextRun(DateTime after)
        {
            DateTime first = StartDate.Date + TimeOfDay;
            DateTime? next = null;
            switch (TriggerType)
            {
                case JobTriggerType.Once:
                    if (first >= after) next = first;
                    break;
                case JobTriggerType.Daily:
                    {
                        int interval = Math.Max(1, DaysInterval);
                        if (first >= after)
                        {
                            next = first;
                        }
                        else
                        {
                            int steps = (int)Math.Ceiling((after - first).TotalDays / interval);
                            next = first.AddDays((double)steps * interval);
                        }
                        break;
                    }
                case JobTriggerType.Weekly:
                    {
                        int interval = Math.Max(1, WeeksInterval);
                        DateTime weekOfStart = StartDate.Date.AddDays(-(int)StartDate.DayOfWeek);
                        DateTime day = (after > first ? after.Date : StartDate.Date);
                        for (int i = 0; i <= 7 * interval + 7; i++, day = day.AddDays(1))
                        {
                            int week = (int)((day - weekOfStart).TotalDays / 7);
                            DateTime candidate = day + TimeOfDay;
                            if (week % interval == 0 && IsWeekDaySelected(day.DayOfWeek) && candidate >= after && candidate >= first)
                            {
                                next = candidate;
                                break;
                            }
                        }
                        break;
                    }
                case JobTriggerType.Monthly:
                case JobTriggerType.MonthlyDayOfWeek:
                    {
                        DateTime month = new DateTime(Math.Max(after.Ticks, first.Ticks)).Date;
                        month = new DateTime(month.Year, month.Month, 1);
                        for (int i = 0; i < 12 * 8 && next == null; i++, month = month.AddMonths(1))
                        {
                            if (!IsMonthSelected(month.Month)) continue;
                            DateTime candidate;
                            if (TriggerType == JobTriggerType.Monthly)
                            {
                                if (DayOfMonth < 1 || DayOfMonth > DateTime.DaysInMonth(month.Year, month.Month)) continue;
                                candidate = new DateTime(month.Year, month.Month, DayOfMonth) + TimeOfDay;
                            }
                            else
                            {
                                candidate = DayOfWeekInMonth(month.Year, month.Month) + TimeOfDay;
                            }
                            if (candidate >= after && candidate >= first) next = candidate;
                        }
                        break;
                    }
            }
            if (next.HasValue && HasEndDate && next.Value.Date > EndDate.Date)
            {
                return null;
            }
            return next;
        }

        /// <summary>The schedule in words, e.g. "At 09:00 every 2 days, starting 15/12/2026".</summary>
        public string Describe()
        {
            CultureInfo culture = CultureInfo.CurrentCulture;
            StringBuilder text = new StringBuilder();
            string at = "At " + (StartTime ?? "00:00");
            switch (TriggerType)
            {
                case JobTriggerType.AtSystemStart: return "Run at system startup";
                case JobTriggerType.AtLogon: return "Run at user logon";
                case JobTriggerType.WhenIdle: return "Run when idle for " + IdleMinutes + " minute(s)";
                case JobTriggerType.Once:
                    return at + " on " + StartDate.ToString("d", culture);
                case JobTriggerType.Daily:
                    text.Append(at).Append(DaysInterval > 1 ? " every " + DaysInterval + " days" : " every day");
                    break;
                case JobTriggerType.Weekly:
                    text.Append(at).Append(" every ").Append(ShortNames(WeekDays, ", "))
                        .Append(WeeksInterval > 1 ? " of every " + WeeksInterval + " weeks" : " of every week");
                    break;
                case JobTriggerType.Monthly:
                    text.Append(at).Append(" on day ").Append(DayOfMonth).Append(" of ").Append(MonthsText());
                    break;
                case JobTriggerType.MonthlyDayOfWeek:
                    text.Append(at).Append(" on the ").Append(WeekPartNames[Math.Max(0, Math.Min(4, WeekOfMonth))]).Append(' ')
                        .Append(culture.DateTimeFormat.GetDayName((System.DayOfWeek)((DayOfWeek + 1) % 7)))
                        .Append(" of ").Append(MonthsText());
                    break;
            }
            if (RepeatMinutes > 0)
            {
                text.Append(", every ").Append(RepeatMinutes).Append(" minute(s) for ").Append(RepeatDurationMinutes).Append(" minute(s)");
            }
            text.Append(", starting ").Append(StartDate.ToString("d", culture));
            if (HasEndDate)
            {
                text.Append(", ending ").Append(EndDate.ToString("d", culture));
            }
            return text.ToString();
        }

        private string MonthsText()
        {
            string[] parts = (Months ?? "").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries);
            return parts.Length == 0 || parts.Length >= 12 ? "every month" : ShortNames(Months, ", ");
        }

        private static string ShortNames(string names, string separator)
        {
            List<string> shortNames = new List<string>();
            foreach (string part in (names ?? "").Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string name = part.Trim();
                if (name.Length >= 3)
                {
                    shortNames.Add(char.ToUpperInvariant(name[0]) + name.Substring(1, 2).ToLowerInvariant());
                }
            }
            return string.Join(separator, shortNames.ToArray());
        }
    }
}
