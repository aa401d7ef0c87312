/*
 * Holds the settings for one simulation run behind ISimulationInfos: a string option map, a log
 * interval, optional minimal and maximal time steps, and start and stop times. Each constructor
 * sets Options and any values it receives, and plain properties allow later changes.
 */
using QuareTix.Simulation.ObjectInterface;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Calculation.Simulation
{
    public class SimulationInfos : ISimulationInfos
    {
        private Dictionary<string, string> _options;

        public Dictionary<string, string> Options
        {
            get { return _options; }
            set { _options = value; }
        }

        private double _logInterval;

        public double logInterval
        {
            get { return _logInterval; }
            set { _logInterval = value; }
        }

        /// <summary>
        /// Nullable, but both parameterized constructors always set it; only the parameterless
        /// constructor leaves it null.
        /// </summary>
        private double? _minTimeStep;

        public double? minimalTimeStep
        {
            get { return _minTimeStep; }
            set { _minTimeStep = value; }
        }

        /// <summary>
        /// No constructor sets this, so it stays null unless assigned through maximalTimeStep.
        /// </summary>
        private double? _maxTimeStep;

        public double? maximalTimeStep
        {
            get { return _maxTimeStep; }
            set { _maxTimeStep = value; }
        }

        private double _startTime;

        public double startTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }

        private double _stopTime;

        public double stopTime
        {
            get { return _stopTime; }
            set { _stopTime = value; }
        }
        /// <summary>
        /// creates a new Simulation Info Object
        /// </summary>
        public SimulationInfos()
        {
            // Only Options is created here; the times and interval stay 0 and the time steps null
            // until set.
            Options = new Dictionary<string, string>();
        }
        public SimulationInfos(double logInterval, double minimalTimeStep, double startTime, double stopTime)
        {
            Options = new Dictionary<string, string>();
            this.logInterval = logInterval;
            this.minimalTimeStep = minimalTimeStep;
            this.startTime = startTime;
            this.stopTime = stopTime;
        }

        public SimulationInfos(Dictionary<string, string> Options, double logInterval, double minimalTimeStep, double startTime, double stopTime)
        {
            // Keeps the caller's dictionary reference without copying it, so later edits on either
            // side are shared; a null argument leaves Options null.
            this.Options = Options;
            this.logInterval = logInterval;
            this.minimalTimeStep = minimalTimeStep;
            this.startTime = startTime;
            this.stopTime = stopTime;
        }
    }
}
