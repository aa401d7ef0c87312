using System;
using System.Xml.Serialization;
using System.Runtime.CompilerServices;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Provides the time context type. All connections and parameters should be assigned a 
    /// ContextType at setup. Mixing units between related variables can cause significant errors
    /// in simulation, as the errors introduced by unit mismatches are not easily identified. The 
    /// framework will automatically convert between units in certain conditions to reduce the chance of these
    /// sort of bugs. DateTime version of the time-context—time is something that should be exact across 
    /// a timeseries, so this is used when PortClassification is set to Time for a Port.
    /// </summary>
    public class TimeContext : ContextType
    {
        /// <summary>
        /// Created eagerly and only through the private constructor, so all time ports and
        /// parameters share one instance. The reference comparison in IterationPort.SetConnection
        /// relies on this.
        /// </summary>
        private static readonly TimeContext _instance = new TimeContext();

        [MethodImpl(MethodImplOptions.NoInlining)]
        private TimeContext()
        {
            name = "TimeContext";
            unit = "s";
            minValue = "";
            maxValue = "";
            // This initial value is date text, not a number, so converting it to double (as
            // IterationPort.Initialise does for unconnected ports) would throw. It is meant for
            // DateTime-typed values.
            initialValue = "01/01/9999 23:59:59.993";
        }

        /// <summary>
        /// Singleton instance of the TimeContext.
        /// </summary>
        public static TimeContext Instance
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _instance;
            }
        }
    }

    /// <summary>
    /// Provides the angle context type. All connections and parameters should be assigned a 
    /// ContextType at setup. Mixing units between related variables can cause significant errors
    /// in simulation, as the errors introduced by unit mismatches are not easily identified. The 
    /// framework will automatically convert between units in certain conditions to reduce the chance of these
    /// sort of bugs.
    /// </summary>
    public class AngleContext : ContextType
    {
        /// <summary>
        /// A single shared instance lets context checks compare by reference.
        /// </summary>
        private static readonly AngleContext _instance = new AngleContext();

        [MethodImpl(MethodImplOptions.NoInlining)]
        private AngleContext()
        {
            // The context name differs from the class name. Warnings in
            // IterationPort.SetConnection report this name.
            name = "RelativePosition";
            unit = "deg";
            minValue = "";
            maxValue = "";
            // Angles start at 0 deg when no other value is given.
            initialValue = "0";
        }

        /// <summary>
        /// Singleton instance of the AngleContext.
        /// </summary>
        public static AngleContext Instance
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return _instance;
            }
        }
    }
}
