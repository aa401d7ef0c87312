/*
 * Computes the yearly mean temperature from the 8760 hourly Meteonorm values, builds the WBV
 * header from the location, and copies the four hourly value rows into the WBV time steps. Any
 * exception in these steps is swallowed and reported only through Error, which Pipeline checks
 * after the call.
 */
using System;
using QuareTix.Common;
using log4net;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class ClimateDataMover : IOperation<ClimateData>
    {       
        private readonly IWBVFileWriter _writer;
        private readonly ConfigObj _configObj;
        private ClimateData _climateData;

        public ClimateData Execute(ClimateData climateData)
        {
            try{                
                _climateData = climateData;
                double tm = 0;
                double gm = 0;
                // CalcMeanTandG adds onto the values passed by ref, so they must start at zero.
                CalcMeanTandG(_climateData.MeteonormHours, ref tm, ref gm);
                _climateData.WbvHeader = WbvLocationMapper.LocationToWbvHeader(_climateData.Location);
                // Gm and Tm are set only after the header has been replaced, because values set
                // before the replacement would be lost.
                _climateData.WbvHeader.Gm = gm;
                _climateData.WbvHeader.Tm = tm;
                MoveDataToWbvContent();
                Error = false;
            }catch(Exception ){Error = true;}
            return _climateData;
        }

        public bool Error { get; private set;  }

        public void MoveDataToWbvContent()
        {
            for (int i = 0; i < WbvContent.HoursPerYear; i++)
            {
                // Rows 0 to 3 of fd map to G, T, F and H, and TimeSteps needs at least
                // HoursPerYear entries.
                _climateData.WbvContent.TimeSteps[i].G = _climateData.MeteonormHours.hours.fd[0, i];
                _climateData.WbvContent.TimeSteps[i].T = _climateData.MeteonormHours.hours.fd[1, i];
                _climateData.WbvContent.TimeSteps[i].F = _climateData.MeteonormHours.hours.fd[2, i];
                _climateData.WbvContent.TimeSteps[i].H = _climateData.MeteonormHours.hours.fd[3, i];
            }
        }

        public void CalcMeanTandG(MeteonormHours data, ref double t, ref double g)
        {
            for (int n = 0; n < 8760; ++n)
            {
                t += data.T(n);
                g += data.G(n);
                }
            t /= 8760.0;
        }
    }
}
