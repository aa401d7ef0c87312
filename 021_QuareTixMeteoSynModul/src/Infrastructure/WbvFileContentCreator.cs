/*
 * Decides where the WBV output file goes and stores the full path in ClimateData.FileName. Execute
 * makes sure a folder named _userfiles exists under the configured WBV path, with a subfolder
 * below it named after the location's country. It creates any missing folder with an allow rule
 * for the world SID that subfolders and files inherit. The file name is the normalized location
 * name, prefixed with PCode when present and suffixed with the data years. Execute catches
 * nothing, so a failure here leaves the pipeline as an exception rather than through Error.
 */
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using QuareTix.MeteoSynModul.Infrastructure;
using log4net;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class WBVFileContentCreator : IOperation<ClimateData>
    {
        
        private readonly ConfigObj _configObj;

        private ClimateData _climateData;
        
        public WBVFileContentCreator(ConfigObj configObj)
        {
            _configObj = configObj;
        }

        public WBVFileContentCreator()
        {
            _configObj = new ConfigObj();
        }

        public static string AppendYearToFilename(Location loc, string filename)
        {
            // For example, GStart 1981 and GEnd 2010 give name_1981_2010. GStart 1850 and GEnd
            // 2000 fail the first test and give name_2000. A GEnd of 1899 or less leaves the name
            // unchanged.
            if (loc.GEnd > loc.GStart & loc.GStart > 1899)
            {
                filename = string.Format("{0}_{1}_{2}", filename, loc.GStart, loc.GEnd);
            }
            else if (loc.GEnd > 1899)
            {
                filename = string.Format("{0}_{1}", filename, loc.GEnd);
            }  
            return filename;
        }

        public static string NormalizeWbvFilename(Location loc)
        {
            var filename = FileHelper.GetNameNormalForm(loc.Name);
            // The prefix is added first and the years last, so the result reads
            // PCode_name_start_end.
            filename = PrependPCodeToFilename(loc, filename);
            filename = AppendYearToFilename(loc, filename);
            return filename;            
        }
        
        public static string PrependPCodeToFilename(Location loc, string filename)
        {
            if(!string.IsNullOrEmpty(loc.PCode))
            {
                return string.Format("{0}_{1}", loc.PCode, filename);
            }
            return filename;
        }

        public ClimateData Execute(ClimateData climateData)
        {
            _climateData = climateData;
            SetFileName();
            Error = false;
            return _climateData;
        }

        public bool Error { get; private set;  }

        private static DirectorySecurity GetDirectorySecurity()
        {
            var directorySecurity = new DirectorySecurity();
            var sid = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            directorySecurity.AddAccessRule(new FileSystemAccessRule(sid,
                FileSystemRights.ReadData | FileSystemRights.WriteData | FileSystemRights.Modify |
                FileSystemRights.DeleteSubdirectoriesAndFiles | FileSystemRights.Synchronize | FileSystemRights.Write
                | FileSystemRights.CreateDirectories | FileSystemRights.CreateFiles |
                FileSystemRights.AppendData,
                InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                PropagationFlags.None, AccessControlType.Allow));
            return directorySecurity;
        }

        private void SetFileName()
        {
            var securityDirectory = GetDirectorySecurity();
            var folder = Path.Combine(_configObj.GetWbvPath(), "_userfiles");
            if (!Directory.Exists(folder))
            {
                // Existing folders keep their current rights, because the rule is applied only to
                // folders created here.
                Directory.CreateDirectory(folder, securityDirectory);
            }
            folder = Path.Combine(folder, _climateData.Location.Country);
            if (!Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder, securityDirectory);
            }
            var tempFilename = NormalizeWbvFilename(_climateData.Location);
            _climateData.FileName = Path.Combine(folder, tempFilename + ".wbv");
        }
    }
}
