using System;
using System.IO;
using QuareTix.MeteoSyn.Infrastructure;

namespace QuareTix.MeteoSyn.Infrastructure
{
    /// <summary>
    /// Fetches hourly data through the library in CommonApplicationData and completes missing
    /// Location values.
    /// </summary>
    public class MeteonormCaller : IOperation<ClimateData>
    {
        
        private readonly IMeteonormRepository meteonorm7;

        public MeteonormCaller()
        {
            Error = false;
            var path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "MNCall32.dll");
            IrradiationConverter irradiationConverter = new IrradiationConverter();
            TemperatureConverter temperatureConverter = new TemperatureConverter();
            
            
            meteonorm7 = new Meteonorm7(path, irradiationConverter, temperatureConverter);

        }
        #region Execute
        public ClimateData Execute(ClimateData climateData)
        {
            // A zone below -12 is treated as unset and computed from the location before data is
            // fetched.
            if (climateData.Location.TZone < -12)
            {
                climateData.Location.TZone = meteonorm7.CalcTZone(climateData.Location);
            }

            Error = false;
            climateData.MeteonormHours = meteonorm7.GetHourlyClimateData(climateData.Location);
            // Runs even when ErrorCode is positive, so Location may be filled from failed data.
            FillLocationWithMeteonormValues(climateData.Location, climateData.MeteonormHours);

            if (climateData.MeteonormHours.ErrorCode > 0)
            {
                Error = true;
            }
            
            return climateData;
        }
        #endregion
        public bool Error { get; private set; }

        #region FillLocationWithMeteonormValues
        /*
         * Setze einige Werte aus der Location von der Meteonorm7 Repository, und den Default Werten, 
         * falls noch in Location enthalten sind
         * 
         * Grund: Die Location kann fehlende Daten aus dem Browser bekommen, bei Gth2Wbv Nord oder aus eigener 
         * Interpolation bei der .dll 
         * Hier wird vor der Ausgabe dafuer gesorgt, dass auf alle falle Werte gesetzt sind. 
         */
        private void FillLocationWithMeteonormValues(Location l, MeteonormHours data)
        {
            // check if DataSource is filled
            if (String.IsNullOrEmpty(l.DSource))
            {
                // Without a WMO id the source is marked as interpolated.
                l.DSource = String.IsNullOrEmpty(l.WmoId) ? meteonorm7.DSourceInterpoliert : meteonorm7.DSource;
            }

            // Zeitzone - wenn nicht vorhanden
            if (Math.Abs(l.TZone - 0.0) < 0.1)
            {
                l.TZone = data.TZone;
            }
             
            // Höhenlage
            if (l.Alt < 1)
            {
                l.Alt = data.Alt;
            }

            // Anfangsjahr
            if (l.GStart < 1950)
            {
                l.GStart = data.GStartYear;
            }

            // Endjahr
            if (l.GEnd < 1950)
            {
                l.GEnd = data.GEndYear;
            }
            
        }
        #endregion
    }
}
