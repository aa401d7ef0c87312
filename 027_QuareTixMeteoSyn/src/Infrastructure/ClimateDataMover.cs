using System;
using QuareTix.Common;
using QuareTix.MeteoSyn.Infrastructure;

namespace QuareTix.MeteoSyn.Infrastructure
{
    /*
     * Diese Klasse hat eine einzige Aufgabe. 
     * Sie bewegt daten aus den Rohdateien in das Wbv Format, um daraus die WBVDatei zu machen.
     * Die Input Files kommen von 
     * Meteonorm7.GetHourlyClimateData()
     */

    public class ClimateDataMover : IOperation<ClimateData>
    {

        private readonly IWBVFileWriter writer;
        private readonly ConfigObj config;

        private ClimateData climateData;

       
        /// <summary>
        /// Stores the input, computes means, maps header, copies hours; any exception sets Error
        /// instead of propagating, and the same object is returned.
        /// </summary>
        public ClimateData Execute(ClimateData climateData)
        {
            try
            {
                this.climateData = climateData;

                // Both sums start at zero because CalcMeanTandG accumulates into the passed
                // values.
                double t = 0;
                double g = 0;
                CalcMeanTandG(this.climateData.MeteonormHours, ref t, ref g);

                // The header is replaced from Location, so Gm and Tm must be set after this call
                // or they would be lost.
                this.climateData.WbvHeader = WbvLocationMapper.LocationToWbvHeader(this.climateData.Location);
                this.climateData.WbvHeader.Gm = g;
                this.climateData.WbvHeader.Tm = t;
                MoveDataToWbvContent();
                
                Error = false;
            }
            catch (Exception)
            {
                Error = true;
            }

            return this.climateData;  
        }

        public bool Error { get; private set; }

        #region Filedata 2 WBV

        /*
         * Mover: Bewegt Daten aus der Filedata in das WBV Format
         */
        public void MoveDataToWbvContent()
        {
            // Always copies exactly 8760 hours (a non-leap year); shorter source or target arrays
            // throw, which Execute turns into Error.
            for (int i = 0; i < 8760; i++)
            {
                climateData.WbvContent.TimeSteps[i].G = climateData.MeteonormHours.hours.fd[0, i]; // Globalstrahlung in W/m^2 

                climateData.WbvContent.TimeSteps[i].T = climateData.MeteonormHours.hours.fd[1, i]; // Lufttemperatur in °C
                climateData.WbvContent.TimeSteps[i].F = climateData.MeteonormHours.hours.fd[2, i];
                climateData.WbvContent.TimeSteps[i].H = climateData.MeteonormHours.hours.fd[3, i];
            }
        }
        #endregion
        #region CalcMeanTandG
        /// <summary>
        /// Adds hourly T and G over 8760 hours; only t is divided, so t becomes the annual mean
        /// while g stays the annual sum.
        /// </summary>
        public void CalcMeanTandG(MeteonormHours data, ref double t, ref double g)
        {
            for (int j = 0; j < 8760; j++)
            {
                t += data.T(j);
                g += data.G(j);
            }
            t /= 8760;
        }
        #endregion
    }
}
