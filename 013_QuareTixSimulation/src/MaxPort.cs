/*
 * A double-valued port that reads and writes a Connection<double> and, when logging is on, reports
 * the largest value seen in each logging interval. Each logged access through NewValue or OldValue
 * records the value in loggedValues against info.EndOfTimeStep in logTimes. Log then passes the
 * maximum of that buffer to the DataLogger and resets the buffer. Initialise must run before any
 * logged access, because it creates the lists and the logger. SetConnection or MakeConnection must
 * supply the connection before values are read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;

namespace QuareTix.Simulation
{
    public class MaxPort : Port
    {
        /// <summary>
        /// Null until SetConnection or MakeConnection runs. OldValue and the NewValue getter
        /// dereference it unchecked, while the setter and NewValueAvailable allow null.
        /// </summary>
        protected Connection<double> connection;

        /// <summary>
        /// Values recorded since the last log, kept in step with logTimes. logTimes carries one
        /// extra leading entry, the time at which the buffer was last reset.
        /// </summary>
        private List<double> loggedValues;

        /// <summary>
        /// Created in Initialise only when LogThis is set. It receives one maximum per Log call.
        /// </summary>
        private DataLogger<double> dataLogger;

        public MaxPort(Component c, string n, SimulationInfo i, ContextType contextType, 
            PortClassification classification)
            : base(c, n, i)
        {
            connection = null;
            this.contextType = contextType;
            this.classification = classification;
        }

        public MaxPort(Component c, string n, SimulationInfo i, ContextType contextType)
            : this(c, n, i, contextType, PortClassification.None)
        {
        }

        public MaxPort(SubComponent sc, string n, SimulationInfo i, ContextType contextType, PortClassification classification) :
            base(sc, n, i)
        {
            connection = null;
            this.contextType = contextType;
            this.classification = classification;
        }

        public MaxPort(SubComponent sc, string n, SimulationInfo i, ContextType contextType) :
            this(sc, n, i, contextType, PortClassification.None)
        {
        }

        public override Connection Connection
        {
            get
            {
                return connection;
            }
        }

        public override bool NewValueAvailable
        {
            get
            {
                if (connection != null)
                {
                    return connection.NewValueAvailable;
                }
                return false;
            }
        }

        public double OldValue
        {
            get
            {
                double result = connection.OldValue;
                // An old value is only appended when the last logged time is earlier than the
                // current step end. It never overwrites an entry, so it is recorded at most once
                // per step.
                if (LogThis)
                {
                    if (logTimes.Last() < info.EndOfTimeStep)
                    {
                        loggedValues.Add(result);
                        logTimes.Add(info.EndOfTimeStep);
                    }
                }
                return result;
            }
        }

        public double NewValue
        {
            get
            {
                double result = connection.NewValue;
                if (LogThis)
                {
                    StoreValue(result);
                }
                return result;
            }
            set
            {
                // The value is logged even when no connection exists, so an unconnected port still
                // records what it was given.
                if (LogThis)
                {
                    StoreValue(value);
                }
                if (connection != null)
                {
                    connection.NewValue = value;
                }
            }
        }

        /// <summary>
        /// Keeps one value per step end time, and the last write in a step wins. For example, if
        /// logTimes ends at 2 and EndOfTimeStep is 3, the value is appended with time 3, and a
        /// second write at time 3 overwrites it. If the last logged time lies beyond the current
        /// step end, that time and its value are dropped first.
        /// </summary>
        private void StoreValue(double value)
        {
            if (logTimes.Last() > info.EndOfTimeStep)
            {
                logTimes.Remove(logTimes.Last());
                loggedValues.RemoveAt(loggedValues.Count - 1);
            }
            if (logTimes.Last() < info.EndOfTimeStep)
            {
                loggedValues.Add(value);
                logTimes.Add(info.EndOfTimeStep);
            }
            else
            {
                loggedValues[loggedValues.Count - 1] = value;
            }
        }

        protected internal override void SetConnection(Connection connection)
        {
            base.SetConnection(connection);

            string message;
            SimulationFrameworkWarning warning;

            // A wrong data type always throws. A context mismatch below only throws when
            // ExceptionHandling asks for warnings to be thrown.
            if (connection.DataType != typeof(double))
            {
                throw new SimulationFrameworkException("Type mismatch: " + Name + " must be connected to double port, but it is connected to " + connection.Name + " of another type!");
            }

            if (connection.Context != contextType)
            {
                message = "Context mismatch: " + FullName + " has context " + contextType.Name + " but it is connected to " + connection.Name + " with context " + connection.Context.Name + "!";
                warning = new SimulationFrameworkWarning(message);
                if (ExceptionHandling.Throw(typeof(SimulationFrameworkWarning))) throw warning;
            }

            this.connection = (Connection<double>)connection;
        }

        protected internal override Connection MakeConnection()
        {
            base.MakeConnection();
            // The new connection takes this port's full name and context type.
            connection = new Connection<double>(FullName, info, contextType);
            return connection;
        }

        protected internal override string Log()
        {
            // On a log after StartTime, times and values recorded before StartTime are dropped.
            // The RemoveRange count is the number of times that RemoveAll removed.
            if (info.SimulationTime > info.StartTime && logTimes.First() < info.StartTime)
            {
                var count = logTimes.Count;
                logTimes.RemoveAll(i => i < info.StartTime);
                loggedValues.RemoveRange(0, count - logTimes.Count);
            }
            // Missing data for the current time throws unless a component stopped the simulation.
            // In that case an empty buffer logs 0 and returns an empty string, while a stale but
            // non-empty buffer is still summarised.
            if (logTimes.Last() < info.SimulationTime || loggedValues.Count == 0)
            {
                if (info.SimulationStoppedByComponent)
                {
                    if (loggedValues.Count == 0)
                    {
                        dataLogger.Log(0);
                        return "";
                    }
                }
                else
                {
                    throw new SimulationException(string.Format("{0} has no current data at time t = {1}! Have you forgotton to explicitly write the data, if you have overwritten method Step(double t)?", FullName, info.SimulationTime));
                }
            }
            // For example, values 2.5, 4 and 3 since the last log give 4, which is logged and
            // returned as "4".
            double max = loggedValues.Max();
            dataLogger.Log(max);
            // The buffers reset only when the last record is exactly at SimulationTime, and that
            // time becomes the new leading entry. Otherwise the values are kept for the next log.
            if (logTimes.Last().Equals(info.SimulationTime))
            {
                loggedValues.Clear();
                logTimes.Clear();
                logTimes.Add(info.SimulationTime);
            }
            return max.ToString(CultureInfo.InvariantCulture);
        }

        protected internal override string ReturnDataAsString()
        {
            // Joins every logged maximum with "; " in invariant culture and then removes the
            // trailing separator. For example, 1.5 and 4 become "1.5; 4".
            if (!LogThis || dataLogger == null) return "";
            StringBuilder s = new StringBuilder();
            double data;
            foreach (var item in dataLogger.Data)
            {
                data = (double)item;
                s.Append(Convert.ToString(data, CultureInfo.InvariantCulture) + "; ");
            }
            if (s.Length > 0) s.Remove(s.Length - 2, 2);
            return s.ToString();
        }

        protected internal override object[] ReturnDataAsArray()
        {
            return ReturnDataAsArray(dataLogger.Data);
        }

        protected internal override object[] ReturnDataAndAggregationAsArray()
        {
            return ReturnDataAndAggregationAsArray(dataLogger.Data);
        }

        protected internal override string ReturnAggregatedValue()
        {
            if (!LogThis || dataLogger == null) return "";
            // The aggregate is the largest of all logged maxima, formatted through
            // ErgebnisseRunden.
            return ErgebnisseRunden(dataLogger.Data.Max());
        }

        protected internal override void Initialise()
        {
            if (LogThis)
            {
                // The lists are sized for the number of steps between logs. logTimes starts with
                // the current simulation time so the first comparison with Last() has an element.
                dataLogger = new DataLogger<double>(1);
                loggedValues = new List<double>(info.NumberOfStepsBetweenLogs);
                logTimes = new List<double>(info.NumberOfStepsBetweenLogs) { info.SimulationTime };
            }
        }
    }
}
