/*
 * Converts irradiation values through the base unit W/m², a mean power. To convert, a value goes
 * to W/m² and then to the target unit. The static constructor registers to-base and from-base
 * functions for every unit. Each function gets the day count of the month, which only the
 * per-month units use.
 */
using System.Collections.Generic;
using QuareTix.MeteoSynModul.Properties;


namespace QuareTix.MeteoSynModul
{
    public class IrradiationImportConverter : UnitConverter<IrradiationImportUnit, double>
    {
        static IrradiationImportConverter()
        {
            BaseUnit = IrradiationImportUnit.W_m2;
            RegisterConversion(IrradiationImportUnit.MJ_m2, new ConvertDelegateWithMonth(MJ_m2ToBase), new ConvertDelegateWithMonth(BasetoMJ_m2));
            RegisterConversion(IrradiationImportUnit.Whd_m2, new ConvertDelegateWithMonth(Whd_m2ToBase), new ConvertDelegateWithMonth(BaseToWhd_m2));
            RegisterConversion(IrradiationImportUnit.kWhm_m2, new ConvertDelegateWithMonth(kWhm_m2ToBase), new ConvertDelegateWithMonth(BaseTokWhm_m2));
            RegisterConversion(IrradiationImportUnit.kWhd_m2, new ConvertDelegateWithMonth(kWhd_m2ToBase), new ConvertDelegateWithMonth(BaseTokWhd_m2));
            // W/m² is registered as well, but UnitConverter skips the delegate lookup whenever the
            // base unit is involved.
            RegisterConversion(IrradiationImportUnit.W_m2, new ConvertDelegateWithMonth(W_m2ToBase), new ConvertDelegateWithMonth(BaseToW_m2));
        }

        /// <summary>
        /// The int passed here is the number of days in the month, not a month index. This nested
        /// type hides the base class's delegate of the same name.
        /// </summary>
        public delegate double ConvertDelegateWithMonth(double input, int month);

        /// <summary>
        /// Liefert alle verfügbaren Einheiten mit der Anzeige in Windows.
        /// </summary>
        public static Dictionary<IrradiationImportUnit, string> AvailableUnits()
        {
            // A new dictionary is built on every call and maps each unit to its localized display
            // text.
            var units = new Dictionary<IrradiationImportUnit, string>();
            units.Add(IrradiationImportUnit.Whd_m2, Resources.whd_m2);
            units.Add(IrradiationImportUnit.kWhd_m2, Resources.kwhd_m2);
            units.Add(IrradiationImportUnit.kWhm_m2, Resources.kwhm_m2);
            units.Add(IrradiationImportUnit.MJ_m2, Resources.mj_m2);
            units.Add(IrradiationImportUnit.W_m2, Resources.w_m2);
            return units;
        }



        #region ConvertFromBase

        private static double BaseToW_m2(double input, int daysInMonth)
        {
            return input;
        }

        private static double BaseToWhd_m2(double input, int daysInMonth)
        {
            // A mean of 100 W/m² over 24 h gives 2400 Wh per day.
            return input * 24.0;
        }

        private static double BaseTokWhd_m2(double input, int daysInMonth)
        {
            return input * 24.0 / 1000.0;
        }

        private static double BaseTokWhm_m2(double input, int daysInMonth)
        {
            // For January, 100 W/m² × 24 × 31 / 1000 = 74.4 kWh per month.
            return input * 24.0 * daysInMonth / 1000.0;
        }

        private static double BasetoMJ_m2(double input, int daysInMonth)
        {
            // There are 277.777778 Wh in one MJ, so in January 100 W/m² gives 100 / 277.777778 ×
            // 24 × 31 ≈ 267.84 MJ.
            return input / 277.777778 * 24.0 * daysInMonth;
        }

        #endregion ConvertFromBase

        #region ConvertToBase

        private static double MJ_m2ToBase(double input, int daysInMonth)
        {
            return input * 277.777778 / 24.0 / daysInMonth;
        }

        private static double W_m2ToBase(double input, int daysInMonth)
        {
            return input;
        }

        private static double Whd_m2ToBase(double input, int daysInMonth)
        {
            return input / 24.0;
        }

        private static double kWhd_m2ToBase(double input, int daysInMonth)
        {
            return input / 24.0 * 1000.0;
        }

        private static double kWhm_m2ToBase(double input, int daysInMonth)
        {
            // The inverse of the monthly form: 74.4 / 24 / 31 × 1000 = 100 W/m² for January.
            return input / 24.0 / daysInMonth * 1000.0;
        }

        #endregion ConvertToBase
    }
}
