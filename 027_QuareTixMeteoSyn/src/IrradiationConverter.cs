/*
 * Converts irradiation values between six units, passing every value through Wh_m2 as the common
 * base. The static constructor registers a to-base and a from-base function for each of the other
 * five units with UnitConverter, and its Convert chains them. AvailableUnits supplies display
 * labels for the same six units.
 */
using System;
using System.Collections.Generic;
using QuareTix.MeteoSyn.Properties;

namespace QuareTix.MeteoSyn
{
    class IrradiationConverter : UnitConverter<IrradiationUnit, Double>
    {
        #region Static Constructor
        /// <summary>
        /// Runs once before the class is first used, so the conversions are in place before Convert
        /// is called on an instance. Registering a unit a second time would make RegisterConversion
        /// throw.
        /// </summary>
        static IrradiationConverter()
        {
            BaseUnit = IrradiationUnit.Wh_m2;
            RegisterConversion(IrradiationUnit.MJ_m2, new ConvertDelegate(ConvertMJ_m2_To_Wh_m2), new ConvertDelegate(ConvertWh_m2_To_MJ_m2));
            RegisterConversion(IrradiationUnit.Whd_m2, new ConvertDelegate(ConvertWhd_m2_To_Wh_m2), new ConvertDelegate(ConvertWh_m2_To_Whd_m2));
            RegisterConversion(IrradiationUnit.kJd_m2, new ConvertDelegate(ConvertkJd_m2_To_Wh_m2), new ConvertDelegate(ConvertWh_m2_To_kJd_m2));
            RegisterConversion(IrradiationUnit.kWhd_m2, new ConvertDelegate(ConvertkWhd_m2_To_Wh_m2), new ConvertDelegate(ConvertWh_m2_To_kWhd_m2));
            RegisterConversion(IrradiationUnit.W_m2, new ConvertDelegate(ConvertW_m2_To_Wh_m2), new ConvertDelegate(ConvertWh_m2_To_W_m2));
        }
        #endregion Static Constructor
       
        #region Public Static Methods
        #region AvailableUnits
        /// <summary>
        /// Builds a new dictionary on each call, pairing each unit with its localized label from
        /// the resources.
        /// </summary>
        public static Dictionary<IrradiationUnit, String> AvailableUnits()
        {
			return new Dictionary<IrradiationUnit, String>{
				{ IrradiationUnit.Wh_m2, Properties.Resources.IrradiationUnit_Wh_m2 },
				{ IrradiationUnit.Whd_m2, Properties.Resources.IrradiationUnit_Whd_m2 },
				{ IrradiationUnit.kWhd_m2, Properties.Resources.IrradiationUnit_kWh_m2 },
				{ IrradiationUnit.kJd_m2, Properties.Resources.IrradiationUnit_kJd_m2 },
				{ IrradiationUnit.MJ_m2, Properties.Resources.IrradiationUnit_MJ_m2 },
				{ IrradiationUnit.W_m2, Properties.Resources.IrradiationUnit_W_m2 }
			};
        }
        #endregion AvailableUnits

        #region Conversion Methods
        /// <summary>
        /// The base is already hourly, so 100 in Wh_m2 gives 100 in W_m2.
        /// </summary>
        private static Double ConvertWh_m2_To_W_m2(Double input)
        {
            return input;
        }

        private static Double ConvertW_m2_To_Wh_m2(Double input)
        {
            return input;
        }

        /// <summary>
        /// Divides by 24 to turn a daily sum into the hourly base. ConvertWh_m2_To_W_m2 does not
        /// divide again.
        /// </summary>
        private static Double ConvertWhd_m2_To_Wh_m2(Double input)
        {
            return input / 24.0D;
        }

        private static Double ConvertWh_m2_To_Whd_m2(Double input)
        {
            return input * 24.0D;
        }

        /// <summary>
        /// Multiplies by 277.777778 Wh per MJ and spreads the day over 24 hours, so 24 MJ_m2 gives
        /// about 277.78 Wh_m2.
        /// </summary>
        private static Double ConvertMJ_m2_To_Wh_m2(Double input)
        {
            return input * 277.777778D / 24.0D;
        }

        private static Double ConvertWh_m2_To_MJ_m2(Double input)
        {
            return input / 277.77778D * 24.0D;
        }

        /// <summary>
        /// 86.4 equals 3.6 kJ per Wh times 24 hours, so 864 kJd_m2 gives 10 Wh_m2.
        /// </summary>
        private static Double ConvertkJd_m2_To_Wh_m2(Double input)
        {
            return input / 86.4;
        }

        private static Double ConvertWh_m2_To_kJd_m2(Double input)
        {
            return input * 86.4;
        }

        /// <summary>
        /// Turns a daily kWh sum into the hourly Wh base: 2.4 kWhd_m2 / 24 * 1000 gives 100 Wh_m2.
        /// </summary>
        private static Double ConvertkWhd_m2_To_Wh_m2(Double input)
        {
            return (input / 24.0D) * 1000.0D;
        }

        private static Double ConvertWh_m2_To_kWhd_m2(Double input)
        {
            return (input * 24.0D) / 1000.0D;
        }
        #endregion Conversion Methods
        #endregion Public Static Methods

        #region Public Methods
        /// <summary>
        /// Declared with new, this delegate hides the one of the same name in UnitConverter. The
        /// conversions registered in this class use the one-argument ConvertDelegate.
        /// </summary>
        public new delegate Double ConvertDelegateWithMonth(Double input, Int32 month);
        #endregion Public Methods
    }
}
