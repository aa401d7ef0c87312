using System;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Untyped base of <see cref="Connection{T}"/>: the value link between ports, as the engine
    /// sees it. A value counts as new for the current step once it was written up to the end of
    /// that step (validUntil), and stays new for a shorter step after a step reduction.
    /// </summary>
    public abstract class Connection
    {
        internal string name;
        protected ContextType contextType;
        protected Type dataType;
        protected double validUntil;
        protected bool initalised;
        internal bool iterationValueAvailable;
        private readonly SimulationInfo info;

        protected internal Connection(string name, SimulationInfo info)
        {
            this.name = name;
            this.info = info;
        }

        public string Name { get { return name; } }
        public Type DataType { get { return dataType; } }
        public ContextType Context { get { return contextType; } }
        public SimulationInfo Info { get { return info; } }

        public bool NewValueAvailable
        {
            get { return validUntil >= info.EndOfTimeStep; }
        }

        /// <summary>
        /// Drops the value written in the current step, so it no longer counts as new.
        /// </summary>
        protected internal void EmptyValue()
        {
            validUntil = info.SimulationTime;
            iterationValueAvailable = false;
        }

        protected internal abstract void PrepareForNextStep();
        protected internal abstract void Reset();
        protected internal abstract void Initialise();
        protected internal abstract void SetInitalValueFromString(string textValue);
        protected internal abstract string InitalValueAsString();
    }
}
