/*
 * Abstract base that stores a context's name, unit, bounds and initial value as strings.
 * Subclasses fill the protected fields.
 */
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.Simulation
{
    public abstract class ContextType
    {
        protected string name;
        protected string unit;
        protected string minValue;
        protected string maxValue;
        protected string initialValue;

        public String Name { [MethodImpl(MethodImplOptions.NoInlining)] get { return name; } }
        public String Unit { [MethodImpl(MethodImplOptions.NoInlining)] get { return unit; } }
        protected String MinValue { [MethodImpl(MethodImplOptions.NoInlining)] get { return minValue; } }
        protected String MaxValue { [MethodImpl(MethodImplOptions.NoInlining)] get { return maxValue; } }
        public String InitialValue { [MethodImpl(MethodImplOptions.NoInlining)] get { return initialValue; } }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected ContextType()
        {
            name = "Undefined";
            unit = "[-]";
            initialValue = "";
        }
    }
}
