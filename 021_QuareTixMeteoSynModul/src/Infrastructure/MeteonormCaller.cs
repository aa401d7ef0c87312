/*
 * Fills a ClimateData with hourly Meteonorm values from a Meteonorm7 repository, which the
 * constructor always builds over a fixed folder under CommonApplicationData. Execute resolves a
 * missing time zone, fetches the hours, copies missing location fields from the result, and then
 * sets Error from the result's ErrorCode.
 */
namespace QuareTix.MeteoSynModul.Infrastructure
{
    using System;
    using System.IO;
    using System.Linq;

    public class MeteonormCaller : IOperation<ClimateData>
    {
        private readonly IMeteonormRepository _meteonormRepository;

        /// <summary>
        /// Creates an instance of MeteonormCaller
        /// </summary>
        public MeteonormCaller()
        {
            this.Error=false;
            var folderPath = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData),
                @"Gardazo DalreRel\MeteoSyn\mnd_data");
            var irradiationConverter = new IrradiationConverter();
            var temperatureConverter = new TemperatureConverter();
            this._meteonormRepository = new Meteonorm7(folderPath, irradiationConverter, temperatureConverter);
        }

        /// <summary>
        /// Tries to load climate from meteonorm.
        /// Status can be watched trough Error
        /// </summary>
        /// <param name="climateData"></param>
        /// <returns></returns>
        public ClimateData Execute(ClimateData climateData)
        {
            // No real time zone lies below UTC-12, so a value such as -99 means the zone is unset.
            // The repository computes the zone from the location before the hourly data is
            // requested.
            if (climateData.Location.TZone<-12)
            {
                climateData.Location.TZone = this._meteonormRepository.CalcTZone(climateData.Location);
                    
            }
            // Error is cleared on every call, so a failure from an earlier call does not carry
            // over.
            this.Error = false;
            climateData.MeteonormHours = this._meteonormRepository.GetHourlyClimateData(climateData.Location);

            // ergänze Setuplocation. 
            // Wenn Wetterdaten auch für default-Locationen verwendet werden,
            // muß dies in den locationValues erscheinen.
            this.SetLocationValues(climateData.Location, climateData.MeteonormHours);

            // On error the hours and backfilled location values are still assigned and returned,
            // so callers must check Error.
            if (climateData.MeteonormHours.ErrorCode > 0)
            {
                this.Error = true;
            }
            return climateData;
        }

        /// <summary>
        /// True, if an error occurs
        /// </summary>
        public bool Error
        {
            get;
            private set;
        }

        /// <summary>
        /// A field is filled only when it looks unset: an empty DSource, a TZone near zero, an
        /// altitude below 1, or a year before 1950.
        /// </summary>
        private void SetLocationValues(Location loc, MeteonormHours data)
        {
            if (string.IsNullOrEmpty(loc.DSource))
            {
                // A location without a WMO id gets the repository's interpolated-source label, and
                // one with a WMO id gets its station source.
                loc.DSource = string.IsNullOrEmpty(loc.WmoId) ? this._meteonormRepository.DSourceInterpoliert : this._meteonormRepository.DSource;
            }

            // A TZone within 0.1 of zero counts as unset, so a real UTC location also takes its
            // zone from the data.
            if (Math.Abs(loc.TZone - 0) < 0.1)
            {
                loc.TZone = data.TZone;
            }

            if (loc.Alt < 1.0)
            {
                loc.Alt = data.Alt;
            }

            // For example, a GStart of 0 is replaced by data.GStartYear. A GStart of 1995 is kept.
            if (loc.GStart < 1950)
            {
                loc.GStart = data.GStartYear;
            }

            if (loc.GEnd < 1950)
            {
                loc.GEnd = data.GEndYear;
            }
        }
    }
}
