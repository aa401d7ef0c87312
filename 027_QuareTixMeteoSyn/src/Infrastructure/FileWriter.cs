/*
 * Pipeline step that writes the WBV header and content to the path in ClimateData.FileName.
 * Exceptions set Error instead of propagating, and the same object is passed on either way.
 */
using System;
using QuareTix.Common;

namespace QuareTix.MeteoSyn.Infrastructure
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
                Error = true;
            }

            return climateData;
        }

        public bool Error { get; private set; }
    }
}
