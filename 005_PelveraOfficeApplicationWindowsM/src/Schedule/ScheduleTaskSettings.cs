using System;
using System.IO;
using System.Xml.Serialization;
using Microsoft.VisualBasic;

namespace Pelvera.Office.Application.Schedule
{
    /// <summary>
    /// The settings of one scheduled task that starts the task runner. They are kept as XML by
    /// <see cref="XmlSerializationManager{T}"/>; Save and Load write and read the task itself
    /// through the scheduler component (password and its flag stay out of the XML).
    /// </summary>
    public class ScheduleTaskSettings
    {
        private const string SchedulerProgId = "VSSSCHEDULEMGR.JobScheduler";

        public static string ScheduleTaskRunnerAbsolutePath { get; set; }

        /// <summary>When set, a task may be saved without a parameter for the task runner.</summary>
        public static bool SuppressTaskParameterCheck { get; set; }

        public ScheduleTaskSettings() : this("", ScheduleTaskType.Run_On_Demand)
        {
        }

        public ScheduleTaskSettings(string taskName, ScheduleTaskType type)
        {
            ScheduleTaskName = taskName;
            ScheduleTaskType = type;
            ScheduleTaskDescription = "";
            UserName = Environment.UserDomainName + "\\" + Environment.UserName;
            Password = "";
            EnableSchedule = true;
            EnableDefaultScheduleParameter = true;
            ScheduleParameter = "";
        }

        public string ScheduleTaskName { get; set; }
        public ScheduleTaskType ScheduleTaskType { get; set; }
        public string ScheduleTaskDescription { get; set; }
        public string UserName { get; set; }
        [XmlIgnore] public string Password { get; set; }
        [XmlIgnore] public bool HasPasswordChanged { get; set; }
        public bool EnableSchedule { get; set; }

        /// <summary>When set, the task runner gets the quoted task name instead of ScheduleParameter.</summary>
        public bool EnableDefaultScheduleParameter { get; set; }
        public string ScheduleParameter { get; set; }

        private string RunnerParameter
        {
            get { return EnableDefaultScheduleParameter ? "\"" + ScheduleTaskName + "\"" : ScheduleParameter; }
        }

        /// <summary>Creates or updates the scheduled task; the password is set only when it changed.</summary>
        public void SaveScheduleSettings()
        {
            if (!SuppressTaskParameterCheck && string.IsNullOrEmpty(RunnerParameter))
                throw new InvalidOperationException("The task '" + ScheduleTaskName + "' has no parameter for the task runner.");
            dynamic scheduler = Interaction.CreateObject(SchedulerProgId);
            try
            {
                scheduler.Job(ScheduleTaskName);
            }
            catch (FileNotFoundException)
            {
                scheduler.AddTask(ScheduleTaskName);
            }
            dynamic task = scheduler.EditTask(ScheduleTaskName);
            task.Account = UserName;
            if (HasPasswordChanged)
                task.Password = Password;
            task.ApplicationName = "\"" + ScheduleTaskRunnerAbsolutePath + "\"";
            task.Parameters = RunnerParameter;
            task.Enabled = EnableSchedule;
            scheduler.SaveTask();
            HasPasswordChanged = false;
        }

        /// <summary>Reads the account, parameter and state of an existing task; a missing task changes nothing.</summary>
        public void LoadScheduleSettings()
        {
            dynamic scheduler = Interaction.CreateObject(SchedulerProgId);
            dynamic task;
            try
            {
                task = scheduler.Job(ScheduleTaskName);
            }
            catch (FileNotFoundException)
            {
                return;
            }
            if (!string.IsNullOrEmpty(task.Account))
                UserName = task.Account;
            ScheduleParameter = task.Parameters;
            EnableDefaultScheduleParameter = false;
            EnableSchedule = task.Enabled;
        }
    }
}
