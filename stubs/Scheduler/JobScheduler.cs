// Stand-in for the Windows scheduler COM component "VSSSCHEDULEMGR.JobScheduler", which is not to
// be had off Windows. Visual Basic's CreateObject finds this class by its ProgId among the
// assemblies beside the calling assembly, so the assembly only has to lie in the program's folder.
// Jobs are kept in ScheduledJobs.xml in the folder that the environment variable
// ARKSP_SCHEDULER_DIR names, else in <common application data>/ARKSP2007, so every process sees
// the same jobs. StartTask starts a job's command line (an .exe through mono off Windows); the
// stand-in does not start jobs on their schedules by itself, it only works out their next run.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace VSSSCHEDULEMGR
{
    /// <summary>
    /// Keeps scheduled jobs by reading the whole job list from the XML file on each call and
    /// rewriting it on each change, so a ScheduledJob obtained through Job is a separate copy and
    /// its edits are lost; only the object held by AddTask or EditTask is written by SaveTask. Job
    /// names match case-insensitively, with or without a ".job" suffix. StartTask stores the
    /// started process's ID and start time, and Status reads them back to report a job as running,
    /// ready or never run. NextRunTime takes the earliest firing among a job's schedules; each
    /// schedule is checked day by day from the later of today and its start date, for up to ten
    /// years or until its end date, and schedule types above 4 give no time. Password is left out
    /// of the XML, so it does not survive a save and reload.
    /// </summary>
    [ProgId("VSSSCHEDULEMGR.JobScheduler")]
    public class JobScheduler
    {
        private static readonly XmlSerializer serializer = new XmlSerializer(typeof(List<ScheduledJob>), new XmlRootAttribute("Jobs"));
        private ScheduledJob current;

        public string ScheduleHandle { get; set; }

        private static string JobsFile
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("ARKSP_SCHEDULER_DIR");
                if (string.IsNullOrEmpty(folder))
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKSP2007");
                return Path.Combine(folder, "ScheduledJobs.xml");
            }
        }

        /// <summary>The job names as the scheduler's files are named, e.g. "Sales.job".</summary>
        public string[] GetTasks(ref object status)
        {
            return Load().Select(j => j.Name + ".job").ToArray();
        }

        /// <summary>Starts a new job; it is kept only once SaveTask is called.</summary>
        public void AddTask(string name)
        {
            if (Find(Load(), name) != null)
                throw new IOException("The task '" + name + "' already exists.");
            current = new ScheduledJob { Name = BareName(name) };
        }

        public ScheduledJob EditTask(string name)
        {
            if (current == null || !SameName(current.Name, name))
                current = Job(name);
            return current;
        }

        /// <summary>Writes the job last added or edited.</summary>
        public void SaveTask()
        {
            if (current == null)
                throw new InvalidOperationException("No task is being edited.");
            List<ScheduledJob> jobs = Load();
            jobs.RemoveAll(j => SameName(j.Name, current.Name));
            jobs.Add(current);
            Store(jobs);
        }

        public ScheduledJob Job(string name)
        {
            ScheduledJob job = Find(Load(), name);
            if (job == null)
                throw new FileNotFoundException("The task '" + name + "' does not exist.");
            return job;
        }

        public void DeleteTask(string name)
        {
            List<ScheduledJob> jobs = Load();
            if (jobs.RemoveAll(j => SameName(j.Name, name)) == 0)
                throw new FileNotFoundException("The task '" + name + "' does not exist.");
            Store(jobs);
        }

        /// <summary>Runs the job now: starts its application with its parameters.</summary>
        public bool StartTask(string name)
        {
            List<ScheduledJob> jobs = Load();
            ScheduledJob job = Find(jobs, name);
            if (job == null)
                throw new FileNotFoundException("The task '" + name + "' does not exist.");
            string application = job.ApplicationName.Trim().Trim('"');
            string arguments = job.Parameters;
            if (Path.DirectorySeparatorChar == '/')
            {
                application = application.Replace('\\', '/');
                if (application.EndsWith(".exe", StringComparison.OrdinalIgnoreCase))
                {
                    arguments = "\"" + application + "\" " + arguments;
                    application = "mono";
                }
            }
            Process process = Process.Start(new ProcessStartInfo(application, arguments) { UseShellExecute = false });
            job.LastRun = DateTime.Now;
            job.ProcessId = process.Id;
            Store(jobs);
            return true;
        }

        private static ScheduledJob Find(List<ScheduledJob> jobs, string name)
        {
            return jobs.FirstOrDefault(j => SameName(j.Name, name));
        }

        private static string BareName(string name)
        {
            return name.EndsWith(".job", StringComparison.OrdinalIgnoreCase) ? name.Substring(0, name.Length - 4) : name;
        }

        private static bool SameName(string a, string b)
        {
            return string.Equals(BareName(a), BareName(b), StringComparison.OrdinalIgnoreCase);
        }

        private static List<ScheduledJob> Load()
        {
            if (!File.Exists(JobsFile))
                return new List<ScheduledJob>();
            using (FileStream stream = File.OpenRead(JobsFile))
                return (List<ScheduledJob>)serializer.Deserialize(stream);
        }

        private static void Store(List<ScheduledJob> jobs)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(JobsFile));
            using (FileStream stream = File.Create(JobsFile))
                serializer.Serialize(stream, jobs);
        }
    }

    public class ScheduledJob
    {
        internal const string Never = "0/0/0 0:00";
        internal const string TimeFormat = "M/d/yyyy H:mm";

        public string Name;
        public string Account = "";
        [XmlIgnore] public string Password = "";
        public string ApplicationName = "";
        public string Parameters = "";
        public bool Enabled = true;
        public int IdleMinutes;
        public int IdleDeadline;
        public DateTime? LastRun;
        public int ProcessId;
        public List<JobSchedule> Schedules = new List<JobSchedule>();

        public string Status
        {
            get
            {
                if (IsRunning)
                    return "SCHED_S_TASK_RUNNING";
                if (!Enabled)
                    return "SCHED_S_TASK_DISABLED";
                return LastRun == null ? "SCHED_S_TASK_HAS_NOT_RUN" : "SCHED_S_TASK_READY";
            }
        }

        private bool IsRunning
        {
            get
            {
                if (ProcessId == 0)
                    return false;
                try { return !Process.GetProcessById(ProcessId).HasExited; }
                catch (ArgumentException) { return false; }
            }
        }

        public string LastRunTime
        {
            get { return LastRun == null ? Never : LastRun.Value.ToString(TimeFormat, CultureInfo.InvariantCulture); }
        }

        public string NextRunTime
        {
            get
            {
                DateTime? next = Enabled ? Schedules.Select(s => s.NextRun(DateTime.Now)).Min() : null;
                return next == null ? Never : next.Value.ToString(TimeFormat, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>The schedule at a 1-based index, or Nothing.</summary>
        public JobSchedule Schedule(int index)
        {
            return index >= 1 && index <= Schedules.Count ? Schedules[index - 1] : null;
        }

        /// <summary>The schedule at a 1-based index; the index after the last adds one.</summary>
        public JobSchedule EditSchedule(int index)
        {
            if (index == Schedules.Count + 1)
                Schedules.Add(new JobSchedule());
            return Schedules[index - 1];
        }

        public string[] GetSchedules(ref object list)
        {
            return Schedules.Select(s => s.ToString()).ToArray();
        }

        public void SetTaskIdleTime(int minutes, int deadline)
        {
            IdleMinutes = minutes;
            IdleDeadline = deadline;
        }

        public void GetTaskIdleTime(ref object minutes, ref object deadline)
        {
            minutes = IdleMinutes;
            deadline = IdleDeadline;
        }
    }

    /// <summary>
    /// One trigger. ScheduleType: 0 every Interval days, 1 every Interval weeks on Days, 2 on day
    /// Day of Months, 3 on the Week-th (first..last = 0..4) WeekDay (Monday..Sunday = 0..6) of
    /// Months, 4 once, 5 at system startup, 6 at logon, 7 when idle. Days and Months are lists of
    /// upper-case names joined by " | ".
    /// </summary>
    public class JobSchedule
    {
        public int ScheduleType;
        public int Interval = 1;
        public string Days = "";
        public int Day = 1;
        public int Week;
        public int WeekDay;
        public string Months = "";
        public DateTime StartDate = DateTime.Today;
        public string StartTime = "00:00";
        public string EndDate = "";
        public int RepeatInterval;
        public int RepeatDuration;
        public int RepeatMode;

        public void SetDaysInterval(int days) { ScheduleType = 0; Interval = days; }
        public void GetDaysInterval(ref object days) { days = Interval; }
        public void SetWeekInfo(int weeks, string days) { ScheduleType = 1; Interval = weeks; Days = days; }
        public void GetWeekInfo(ref object weeks, ref object days) { weeks = Interval; days = Days; }
        public void SetMonthlyDateInfo(int day, string months) { ScheduleType = 2; Day = day; Months = months; }
        public void GetMonthlyDateInfo(ref object day, ref object months) { day = Day; months = Months; }

        public void SetMonthlyDOWInfo(int week, int weekDay, string months)
        {
            ScheduleType = 3;
            Week = week;
            WeekDay = weekDay;
            Months = months;
        }

        public void GetMonthlyDOWInfo(ref object week, ref object weekDay, ref object months)
        {
            week = Week;
            weekDay = WeekDay;
            months = Months;
        }

        public void SetRepeatTask(int interval, int duration, int mode)
        {
            RepeatInterval = interval;
            RepeatDuration = duration;
            RepeatMode = mode;
        }

        public void GetRepeatTask(ref object interval, ref object duration, ref object mode)
        {
            interval = RepeatInterval;
            duration = RepeatDuration;
            mode = RepeatMode;
        }

        /// <summary>The first time at or after now on which this trigger fires, within ten years.</summary>
        internal DateTime? NextRun(DateTime now)
        {
            DateTime time, end;
            if (ScheduleType > 4 || !DateTime.TryParse(StartTime, out time))
                return null;
            bool hasEnd = DateTime.TryParse(EndDate, out end);
            DateTime first = StartDate.Date > now.Date ? StartDate.Date : now.Date;
            for (DateTime day = first; day < first.AddYears(10) && !(hasEnd && day > end.Date); day = day.AddDays(1))
            {
                DateTime at = day + time.TimeOfDay;
                if (at >= now && FiresOn(day))
                    return at;
            }
            return null;
        }

        private bool FiresOn(DateTime day)
        {
            int days = (day - StartDate.Date).Days;
            string month = CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(day.Month);
            switch (ScheduleType)
            {
                case 0: return days % Math.Max(Interval, 1) == 0;
                case 1: return days / 7 % Math.Max(Interval, 1) == 0 && Lists(Days, day.DayOfWeek.ToString());
                case 2: return day.Day == Day && Lists(Months, month);
                case 3:
                    bool inWeek = Week == 4 ? day.AddDays(7).Month != day.Month : (day.Day - 1) / 7 == Week;
                    return inWeek && (int)day.DayOfWeek == (WeekDay + 1) % 7 && Lists(Months, month);
                default: return days == 0;
            }
        }

        private static bool Lists(string names, string name)
        {
            return names.Split('|').Any(n => n.Trim().Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        public override string ToString()
        {
            string at = "At " + StartTime + " ";
            string starting = ", starting " + StartDate.ToShortDateString();
            switch (ScheduleType)
            {
                case 0: return at + "every " + Interval + " day(s)" + starting;
                case 1: return at + "every " + Interval + " week(s) on " + Days + starting;
                case 2: return at + "on day " + Day + " of " + Months + starting;
                case 3:
                    string[] weeks = { "first", "second", "third", "fourth", "last" };
                    string weekDay = ((DayOfWeek)((WeekDay + 1) % 7)).ToString();
                    return at + "on the " + weeks[Math.Min(Math.Max(Week, 0), 4)] + " " + weekDay + " of " + Months + starting;
                case 4: return at + "on " + StartDate.ToShortDateString();
                case 5: return "At system startup";
                case 6: return "At logon";
                default: return "When idle";
            }
        }
    }
}
