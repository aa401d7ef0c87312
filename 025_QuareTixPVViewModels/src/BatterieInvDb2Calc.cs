/*
 * Holds one battery inverter's parameters as a plain settable record: AC output ratings,
 * battery-side voltage and current limits, phase support with parallel counts, consumption values
 * and tabulated value pairs. Only the constructor has logic, giving the record a default
 * identifier and empty lists.
 */
namespace QuareTix.PV.ViewModels
{
    #region using
    using System;
    using System.Collections.Generic;
    using QuareTix.Common;
    #endregion

    public class BatterieInvDb2Calc
    {
        #region Public Properties

        public Guid ID { get; set; }
        public string Name { get; set; }

        public string CompanyName { get; set; }

        public double AC_RatedVoltage { get; set; }

        public double AC_RatedPower_25C { get; set; }

        public double AC_30MinPower { get; set; }

        public double AC_60MinPower { get; set; }

        public double AC_MaxGenCurrent { get; set; }

        public double Batt_MinInputVoltage { get; set; }

        public double Batt_MaxInputVoltage { get; set; }

        public double Batt_RatedInputVoltage { get; set; }
        public double Batt_MaxCurrent { get; set; }
        public bool Can1PhaseSystems { get; set; }
        public bool Can2PhaseSystems { get; set; }
        public bool Can3PhaseSystems { get; set; }
        public double MaxNumberParallel1Phase { get; set; }
        public double MaxNumberParallel2Phase { get; set; }
        public double MaxNumberParallel3Phase { get; set; }

        /// <summary>
        /// Starts as an empty list, not null, so callers can add pairs straight away.
        /// </summary>
        public List<TupelViewModel<double, double>> EfficiencyCalc1 { get; set; }

        public double Consumption_WithoutLast { get; set; }
        public double Consumption_Standby { get; set; }

        public bool Available { get; set; }
        /// <summary>
        /// Lower and upper bound of an AC voltage range, kept beside the single AC_RatedVoltage;
        /// nothing here checks that From is below To.
        /// </summary>
        public double AC_RatedVoltageFrom { get; set; }
        public double AC_RatedVoltageTo { get; set; }
        public List<TupelViewModel<string, string>> Units { get; set; }

        #endregion
        /// <summary>
        /// Every new instance gets the same BatInv identifier from DBQuareTixDefaults until a
        /// caller replaces it, and both lists are created empty.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public BatterieInvDb2Calc()
        {
            ID = DBQuareTixDefaults.BatInv;
            EfficiencyCalc1 = new List<TupelViewModel<double, double>>();
            Units = new System.Collections.Generic.List<TupelViewModel<string, string>>();
        }
    }
}
