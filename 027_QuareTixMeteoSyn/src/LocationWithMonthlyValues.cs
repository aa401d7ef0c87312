/*
 * A serializable holder for one location, four twelve-element monthly series, and the irradiation
 * and temperature units the series are kept in.
 */
using System;

namespace QuareTix.MeteoSyn
{
    [Serializable]
    class LocationWithMonthlyValues
    {
        #region Member Variables
        public IrradiationUnit IrradiationUnit;
        public TemperatureUnit TemperatureUnit;
        public Location location;
        #endregion Member Variables

        #region Default Constructor.
        /// <summary>
        /// Each new instance gets its own Location and four arrays of twelve entries, indexed 0 to
        /// 11 like the month argument of UnitConverter.Convert. Every entry starts at -999, the
        /// value TemperatureConverter returns for DefaultValue999.
        /// </summary>
        public LocationWithMonthlyValues()
        {
            location = new Location();
            G = new Double[12] { -999D, -999D, -999D, -999D, -999D, -999D, -999D,
            -999D, -999D, -999D, -999D, -999D };
            T = new Double[12] { -999D, -999D, -999D, -999D, -999D, -999D, -999D,
            -999D, -999D, -999D, -999D, -999D };
            F = new Double[12] { -999D, -999D, -999D, -999D, -999D, -999D, -999D,
            -999D, -999D, -999D, -999D, -999D };
            H = new Double[12] { -999D, -999D, -999D, -999D, -999D, -999D, -999D,
            -999D, -999D, -999D, -999D, -999D };
            // The default units are Whd_m2 for irradiation and Celsius for temperature.
            this.IrradiationUnit = IrradiationUnit.Whd_m2;
            this.TemperatureUnit = TemperatureUnit.Celsius;
        }
        #endregion Default Constructor.

        #region Public Properties
        public Double[] F { get; set; }
        public Double[] G { get; set; }
        public Double[] H { get; set; }
        public Double[] T { get; set; }
        #endregion Public Properties
    }
}
