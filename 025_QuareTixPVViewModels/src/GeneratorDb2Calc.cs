using System;
using System.Collections.Generic;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Generator data handed from the product database to the calculation (mapped from Products_Generator).
    /// </summary>
    public class GeneratorDb2Calc
    {
        public GeneratorDb2Calc()
        {
            Consumption = new List<TupelViewModel<double, double>>();
            Units = new List<TupelViewModel<string, string>>();
        }

        public Guid ID { get; set; }
        public string Name { get; set; }
        public string Company { get; set; }
        public bool Discontinued { get; set; }
        public double AC_RatedVoltage { get; set; }
        public double AC_RatedPower { get; set; }
        public double AC_MaxPower { get; set; }
        public double AC_RatedCurrent { get; set; }
        public int NumberOfPhases { get; set; }
        public string FuelName { get; set; }
        public Guid FuelID { get; set; }
        public List<TupelViewModel<double, double>> Consumption { get; set; }
        public List<TupelViewModel<string, string>> Units { get; set; }
    }
}
