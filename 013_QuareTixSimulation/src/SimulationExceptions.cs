using System;

namespace QuareTix.Simulation
{
    /// <summary>
    /// A fault in how a plant is built or wired (unknown component, port or parameter, wrong
    /// connection). Always thrown.
    /// </summary>
    public class SimulationFrameworkException : Exception
    {
        public SimulationFrameworkException(string message) : base(message) { }
    }

    /// <summary>
    /// A doubtful but usable plant setting; thrown only under ExceptionPolicy.Debug.
    /// </summary>
    public class SimulationFrameworkWarning : Exception
    {
        public SimulationFrameworkWarning(string message) : base(message) { }
    }

    /// <summary>
    /// A fault while the simulation runs (no convergence, bad time settings, value not ready).
    /// </summary>
    public class SimulationException : Exception
    {
        public SimulationException(string message) : base(message) { }
    }
}
