namespace Pelvera.Office.Application.Schedule
{
    /// <summary>How a scheduled task is started: on demand has no trigger of its own.</summary>
    public enum ScheduleTaskType
    {
        Run_On_Demand
    }

    /// <summary>How a scheduled task is stopped.</summary>
    public enum ScheduleTaskStopType
    {
    }
}
