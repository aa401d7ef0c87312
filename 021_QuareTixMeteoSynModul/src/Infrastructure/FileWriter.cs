/*
 * Pipeline step that writes the header and content of a ClimateData to its FileName through one
 * reused WBVFileWriter. Any exception only sets Error to true; the same object is returned either
 * way, so later steps still receive it.
 */
using System;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class FileWriter : IOperation<ClimateData>
    {
        private readonly WBVFileWriter writer;

        public FileWriter()
        {
            writer = new WBVFileWriter();
        }

        public ClimateData Execute(ClimateData climateData)
        {
            try
            {
                writer.Write(climateData.FileName, climateData.WbvHeader, climateData.WbvContent);
                Error = false;
            }
            catch (Exception)
            {

                Error = true;;
            }

            return climateData;
        }

        public bool Error { get; private set; }
    }
}
