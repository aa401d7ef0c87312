using System.Collections.Generic;

namespace QuareTix.Common
{
    /// <summary>One hour of a WBV climate file.</summary>
    public class TimeStep
    {
        /// <summary>Global radiation on the horizontal in W/m².</summary>
        public double G { get; set; }

        /// <summary>Air temperature in °C.</summary>
        public double T { get; set; }

        /// <summary>Third value column of the file (row 2 of the hourly source data).</summary>
        public double F { get; set; }

        /// <summary>Fourth value column of the file (row 3 of the hourly source data).</summary>
        public double H { get; set; }
    }

    /// <summary>The hourly values of a WBV climate file; a new content holds one year of zero hours.</summary>
    public class WbvContent
    {
        public const int HoursPerYear = 8760;

        public WbvContent()
        {
            TimeSteps = new List<TimeStep>(HoursPerYear);
            for (int i = 0; i < HoursPerYear; i++)
            {
                TimeSteps.Add(new TimeStep());
            }
        }

        public List<TimeStep> TimeSteps { get; set; }
    }

    /// <summary>A whole WBV climate file.</summary>
    public class WbvFile
    {
        public WbvHeader Header { get; set; }

        public WbvContent Content { get; set; }
    }
}
