/*
 * Writes Meteonorm hourly data as a WBV file under c:\temp\_userfiles\<Country>, named after the
 * legalized header name. CreateWbvFile computes the header means and copies the four data rows
 * into the shared WbvContent buffer. It then creates any missing folders, writes the file and
 * returns the written path.
 */
using System.IO;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class WbvFileCreator
    {
        private readonly WbvContent _wbvContent = new WbvContent();
        private string _path = "";

        public WbvFileCreator(string path)
        {
            _path = path;
        }

        /// <summary>
        /// Rows 0 to 3 of the matrix map to G, T, F and H for each of the 8760 hours.
        /// </summary>
        private void MoveDataToWbvContent(MeteonormHours data)
        {
            for (var i = 0; i < 8760; i++)
            {
                _wbvContent.TimeSteps[i].G = data.hours.fd[0, i];
                _wbvContent.TimeSteps[i].T = data.hours.fd[1, i];
                _wbvContent.TimeSteps[i].F = data.hours.fd[2, i];
                _wbvContent.TimeSteps[i].H = data.hours.fd[3, i];
            }
        }

        public string CreateWbvFile(MeteonormHours data, Location location)
        {
            double tMean = 0.0;
            double gMean = 0.0;

            CalcMeanTandG(data, ref tMean, ref gMean);
            var wbvHeader = WbvLocationMapper.LocationToWbvHeader(location);
            wbvHeader.Gm = gMean;
            wbvHeader.Tm = tMean;

            MoveDataToWbvContent(data);

            const string rootPath = "c:\\temp";
            var userPath = Path.Combine(rootPath, "_userfiles");
            if ( !Directory.Exists(userPath))
            {
                Directory.CreateDirectory(userPath);
            }

            // A null Country makes Path.Combine throw ArgumentNullException.
            var locationPath = Path.Combine(userPath, location.Country);
            if ( !Directory.Exists(locationPath))
            {
                Directory.CreateDirectory(locationPath);
            }

            var filename = FileHelper.GetLegalizedFileName(wbvHeader.Name);
            var fn2 = Path.Combine(locationPath, filename + ".wbv");

            IWBVFileWriter writer = new WBVFileWriter();
            writer.Write(fn2, wbvHeader, _wbvContent);

            return fn2;
        }

        /// <summary>
        /// Sums T and G over 8760 hours onto the zero inputs. Only t is then divided by 8760, so g
        /// stays the yearly sum.
        /// </summary>
        private void CalcMeanTandG(MeteonormHours data, ref double t, ref double g)
        {
            for (int i = 0; i < 8760; i++)
            {
                t = t + data.T(i);
                g = g + data.G(i);
            }
            t = t / 8760.0;
        }
    }
}
