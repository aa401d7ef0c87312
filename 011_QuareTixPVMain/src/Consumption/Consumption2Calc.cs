/*
 * Holds one consumption profile: a name and id, day count, interval, value count, total, update
 * time, a user-defined flag, a version and the list of values. ConsumptionXmlSerializer writes and
 * reads every one of these members.
 */
namespace QuareTix.PV.Main.Consumption
{
    using System;
    using Common;
    using QuareTix.Common;
    using QuareTix.Common.UnitConversion;

    public class Consumption2Calc
    {
        #region Fields
        public Guid Id { get; set; }
        public string Name { get; set; }
        public int NoOfDays { get; set; }
        public int Intervall { get; set; }
        public int NoOfValues { get; set; }
        public double TotalConsumption { get; set; }
        public DateTime UpdatedAt { get; set; }
        public Verbrauchsliste Values;
        public bool IsUserDefined { get; set; }
        public int Version { get; set; }

        #endregion

        #region Constructors

        public Consumption2Calc()
        {
            // A new object starts with an empty value list and version 1. Values is a public
            // field, so callers may replace the list outright.
            Values = new Verbrauchsliste(false);
            Version = 1;
        }

        #endregion

    }
}
