/*
 * Holds the run-wide flags of one simulation and passes its time questions on to a TimeController.
 * Every time property and calendar method reads the controller on each call, so they report
 * whatever controller was set last. Until SetTimeControler is called, all of them except
 * NumberOfStepsBetweenLogs fail on the null controller.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Run-wide settings and the current time of a simulation, shared by the plant, its components,
    /// ports and connections. The time values are read from the TimeController set with
    /// SetTimeControler.
    /// </summary>
    public class SimulationInfo
    {
        /// <summary>
        /// Null until SetTimeControler is called.
        /// </summary>
        private TimeController timeController;
        private readonly bool logDetailedLocalDebugInformation;
        private readonly bool logDebugInformation;

        public SimulationInfo(bool logDetailedLocalDebugInformation, bool logDebugInformation)
        {
            this.logDetailedLocalDebugInformation = logDetailedLocalDebugInformation;
            this.logDebugInformation = logDebugInformation;
        }

        /// <summary>
        /// The controller can be replaced; readers see the new one on their next call, because
        /// nothing caches its values.
        /// </summary>
        internal void SetTimeControler(TimeController timeController)
        {
            this.timeController = timeController;
        }

        internal TimeController timeInfos
        {
            get { return timeController; }
        }

        /// <summary>
        /// Plain flags with no logic of their own. Other code sets and reads them to control
        /// logging and to pause or end a run.
        /// </summary>
        public bool LogAllFields { get; set; }
        public bool LogAllTimes { get; set; }
        public bool Pause { get; set; }
        public bool Stop { get; set; }
        public bool SimulationStoppedByComponent { get; set; }

        public double StepSize { get { return timeController.StepSize; } }
        public double SimulationTime { get { return timeController.Time; } }
        /// <summary>
        /// Connection.NewValueAvailable compares a connection's validUntil against this value.
        /// </summary>
        public double EndOfTimeStep { get { return timeController.EndOfStepTime; } }
        public double StartTime { get { return timeController.StartTime; } }
        public double StopTime { get { return timeController.StopTime; } }
        public double LogInterval { get { return timeController.LogInterval; } }
        public double MinStepSize { get { return timeController.MinStepSize; } }
        public double MaxStepSize { get { return timeController.MaxStepSize; } }

        /// <summary>
        /// Size hint for the log buffers of ports; 1 while no time controller is set (components
        /// built only to list their members).
        /// </summary>
        public int NumberOfStepsBetweenLogs
        {
            get { return timeController == null ? 1 : timeController.NumberOfStepsBetweenLogs; }
        }

        public string Bis { get { return timeController.Bis; } }

        public List<object[]> ReturnTimeDataAsArray(int startRows)
        {
            return timeController.ReturnDataAsArray(startRows);
        }

        public string ReturnTimeDataAsString()
        {
            return timeController.ReturnDataAsString();
        }

        /// <summary>
        /// These methods convert the moment passed in, not the current SimulationTime.
        /// </summary>
        public int DayOfSimulation(double moment) { return timeController.DayOfSimulation(moment); }
        public int DayOfYear(double moment) { return timeController.DayOfTheYear(moment); }
        public int MonthOfYear(double moment) { return timeController.Month(moment); }
        public int HourOfDay(double moment) { return timeController.Hour(moment); }
        public int MinuteOfHour(double moment) { return timeController.Minute(moment); }
    }
}
