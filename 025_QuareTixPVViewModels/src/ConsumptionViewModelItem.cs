/*
 * Describes one consumption record: name, description, time span, value count, total consumption
 * and unit. The constructor fills defaults, so a new instance starts as a user-defined record with
 * a total of 5000 in the annual consumption unit.
 */
using System;

namespace QuareTix.PV.ViewModels
{
    public class ConsumptionViewModelItem
    {

        public ConsumptionViewModelItem()
        {
            // These three counts are independent literals. Nothing recomputes NoOfValues when
            // NoOfDays or Intervall changes, so callers keep them consistent: here 365 × 1440 / 60
            // = 8760.
            NoOfDays = 365;
            Intervall = 60;
            NoOfValues = 8760;
            TotalConsumption = 5000;
            Unit = Constants.ConsumptionPerAnnual;
            Name = string.Empty;
            Description = string.Empty;
            IsUserDefined = true;
        }
        public Guid Id { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public int NoOfDays { get; set; }
        public int Intervall { get; set; }
        public int NoOfValues { get; set; }
        public double TotalConsumption { get; set; }
        /// <summary>
        /// The constructor does not set this, so it stays 0 until assigned.
        /// </summary>
        public double TotalConsumptionCalculated { get; set; }
        public DateTime UpdatedAt { get; set; }
        public bool IsUserDefined { get; set; }

        public string Unit { get; set; }

       
    }
}
