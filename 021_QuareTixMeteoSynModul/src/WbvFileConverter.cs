/*
 * Reads only the header of a WBV file and maps it to a single location in ConvertedLocations; no
 * hourly data is loaded. A failed file check gives false. Any read or mapping error also gives
 * false, with the format error text in ConvertMessage.
 */
using System;
using System.Collections.Generic;
using QuareTix.Common;
using QuareTix.MeteoSynModul.Infrastructure;

namespace QuareTix.MeteoSynModul
{
    public class WbvFileConverter : ClimaConverter , IClimaConverter
    {
        public override List<LocationWithMonthlyValues> ConvertString(string content)
        {
            throw new NotImplementedException();
        }

        public override bool ConvertFile(string file)
        {
            if ( !Guard(file) )
            {
                return false;
            }
            try
            {
                var loc = new LocationWithMonthlyValues();
                var header = WbvHeaderReader.GetHeader(file);
                loc.location = WbvLocationMapper.WbvToLocation(header);
                ConvertedLocations = new List<LocationWithMonthlyValues> {loc};
                return true;
            }
            catch (Exception)
            {
                ConvertMessage = Messages.FormatFehler;
                return false;
            }
        }
    }
}
