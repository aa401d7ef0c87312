/*
 * Abstract base for file converters: it starts with an empty location list and an empty message.
 * Guard is the shared precheck a subclass calls before reading a file. Guard fails on a null path,
 * a missing file or a file that cannot be opened for reading, and in each case it stores a
 * localized message in ConvertMessage.
 */
using System.Collections.Generic;
using System.IO;
using QuareTix.MeteoSynModul.Infrastructure;


namespace QuareTix.MeteoSynModul
{
    public abstract class ClimaConverter : IClimaConverter
    {
        public ClimaConverter()
        {
            ConvertedLocations = new List<LocationWithMonthlyValues>();
            ConvertMessage = string.Empty;
        }

        public string ConvertMessage { get; set; }
        public List<LocationWithMonthlyValues> ConvertedLocations { get; set; }
        public List<ClimateDataRow> Hours { get; private set; }

        public abstract bool ConvertFile(string file);

        public abstract List<LocationWithMonthlyValues> ConvertString(string content);

        public bool Guard(string file)
        {
            if (file == null)
            {
                ConvertMessage = Messages.KeinFileAngegeben;
                return false;
            }

            if (!File.Exists(file))
            {
                ConvertMessage = string.Format(Messages.FileNichtGefunden, file);
                return false;
            }

            // Opening the file and closing it at once checks that it can be read. Any exception at
            // this step is reported as a locked file, naming only the file, not the folder.
            try
            {
                using (FileStream fs = File.Open(file, FileMode.Open, FileAccess.Read))
                {
                    fs.Close();
                }
            }
            catch (System.Exception)
            {
                string fileName = Path.GetFileName(file);
                ConvertMessage = string.Format(Messages.FileIstGesperrt, fileName);
                return false;
            }

            return true;
        }
    }
}
