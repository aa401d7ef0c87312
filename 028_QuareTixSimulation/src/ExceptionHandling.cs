using System;
using System.Runtime.CompilerServices;

namespace QuareTix.Simulation
{
    /// Class containing the framework exception handling mechanism.
	public static class ExceptionHandling
    {
        /// Current exception handling policy.
        private static ExceptionPolicy policy;
        /// Current exception handling policy
        public static ExceptionPolicy CurrentPolicy { [MethodImpl(MethodImplOptions.NoInlining)] get { return policy; } [MethodImpl(MethodImplOptions.NoInlining)] set { policy = value; } }

        /// Function to indicate if exceptions of the specified type should be thrown.
        /// <param name="ExceptionType">Exception type in question</param>
        /// <returns>True if an exception of the specified type should be thrown, false otherwise.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static bool Throw(Type ExceptionType)
        {
            // Only the two warning types are ever suppressed, and only outside Debug; every other
            // type is always thrown.
            if (ExceptionType == typeof(SimulationFrameworkWarning) || ExceptionType == typeof(SimulationWarning))
                if (policy != ExceptionPolicy.Debug) return false;
            return true;
        }

        /// Function to indicate if exceptions of the specified type should be wrapped.
        /// <param name="ExceptionType">Exception type in question.</param>
        /// <returns>True if an exception of the specified type should be wrapped, false otherwise.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal static bool Wrap(Type ExceptionType)
        {
            // No exception type is ever wrapped.
            return false;
        }

        /// <summary>
        /// Release is the default, so warnings stay silent until CurrentPolicy is switched to
        /// Debug.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        static ExceptionHandling()
        {
            policy = ExceptionPolicy.Release;
        }
    }

    /// This class should be used by Simulation Framework developers to indicate a simulation situation that is
    /// encountered but does not prevent the simulation from running to completion.
    /// <example>
    /// This class may be used by fractional Start-Stop device implementations to indicate that a device has been
    /// cycled more than the rated value.
    /// </example>
    internal class SimulationWarning : Exception
    {
        /// Construct a SimulationWarning with a custom message.
        /// <param name="message">String that is passed as a simple warning message to the user.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal SimulationWarning(string message) : base(message) { }
    }
}
