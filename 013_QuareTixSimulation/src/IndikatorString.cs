/*
 * Provides one shared text context named Indikatortext with unit (String) and empty bounds and
 * initial value. Its constructor is private, so Instance is the only way to reach it.
 */
using System;

namespace QuareTix.Simulation
{
    public class IndikatorString : ContextType
    {
        private static readonly IndikatorString instance = new IndikatorString();

        private IndikatorString()
        {
            name = "Indikatortext";
            unit = "(String)";
            minValue = "";
            maxValue = "";
            initialValue = "";
        }

        public static IndikatorString Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
