/*
 * Pipeline step that prepares the output location for a WBV file without writing it. It ensures a
 * climate folder and a country subfolder exist under the configured WBV path. It then stores the
 * full target file name in both ClimateData.FileName and Location.FileName for later steps. The
 * file name is built from the normalized location name, an optional postal-code prefix and a year
 * suffix.
 */
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;

namespace QuareTix.MeteoSyn.Infrastructure
{
    public class WBVFileContentCreator : IOperation<ClimateData>
    {
        private readonly ConfigObj config;
        private ClimateData climateData;

        public WBVFileContentCreator(ConfigObj configObj)
        {
            config = configObj;
        }
        public WBVFileContentCreator()
        {
            
            config = new ConfigObj();
        }

        public ClimateData Execute(ClimateData climateData)
        {
            // Exceptions from CreateDir are not caught here, so they leave Execute before Error is
            // set.
            this.climateData = climateData;
            CreateDir();
            Error = false;

            return this.climateData;
        }

        public bool Error { get; private set; }

        public static string AppendYearToFilename(Location loc, string filename)
        {
            // Examples: GStart 1991 and GEnd 2010 give "name@1991-2010". GStart 0 with GEnd 2010,
            // or both 2005, give "name@2010". A GEnd of 1899 or less leaves the name unchanged.
            if (loc.GEnd > loc.GStart && loc.GStart > 1899)
            {
                filename = string.Format("{0}@{1}-{2}", filename, loc.GStart, loc.GEnd);
            }

            else if (loc.GEnd > 1899)
            {
                filename = string.Format("{0}@{1}", filename, loc.GEnd);
            }

            return filename;
        }

        /*
         * c&c mixer eine Location in einem unique filename zu verwandeln
         */
        public static string NormalizeWbvFilename(Location loc)
        {
            var name = FileHelper.GetNameNormalForm(loc.Name);
            // The prefix is added before the year suffix. So if the normalized name is "Bern" with
            // PCode "CH" and years 1991 to 2010, the result is "CH_Bern@1991-2010".
            name = PrependPCodeToFilename(loc, name);
            name = AppendYearToFilename(loc, name);

            return name;
        }

        public static string PrependPCodeToFilename(Location loc, string filename)
        {
            if (!string.IsNullOrEmpty(loc.PCode))
            {
                return string.Format("{0}_{1}", loc.PCode, filename);
            }

            return filename;
        }

        #region Create Directory Structure
        /*
         * first: place climate folder in the wbv path 
         * then: place nation folder inside 
         * then: place the file here 
         */
        private void CreateDir()
        {
            // The security descriptor only takes effect on folders created here; existing folders
            // keep their permissions.
            var security = WorldAccessRule();

            var climatepath = Path.Combine(config.GetWbvPath(), "climate");
            if (!Directory.Exists(climatepath))
            {
                Directory.CreateDirectory(climatepath, security);
            }

            // Path.Combine throws if Country is null, which leaves Execute with an exception.
            climatepath = Path.Combine(climatepath, climateData.Location.Country);
            
            if (!Directory.Exists(climatepath))
            {
                Directory.CreateDirectory(climatepath, security);
            }
            
            var validFilename = NormalizeWbvFilename(climateData.Location);
            
            // Only the name is built; the file itself is written later, by FileWriter.
            climateData.FileName = Path.Combine(climatepath, validFilename + ".WBV");
            climateData.Location.FileName = climateData.FileName;
        }

        private static DirectorySecurity WorldAccessRule()
        {
            var directorySecurity = new DirectorySecurity();
            // WorldSid is the well-known Everyone group.
            var everyoneSid = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            // Grants Everyone read, write, delete and execute rights, but not ChangePermissions or
            // TakeOwnership. The inheritance flags pass the rule on to subfolders and files.
            var fsa = new FileSystemAccessRule(everyoneSid,
                                                   FileSystemRights.ReadData
                                                   | FileSystemRights.WriteData
                                                   | FileSystemRights.AppendData
                                                   | FileSystemRights.ReadExtendedAttributes
                                                   | FileSystemRights.WriteExtendedAttributes
                                                   | FileSystemRights.ExecuteFile
                                                   | FileSystemRights.DeleteSubdirectoriesAndFiles
                                                   | FileSystemRights.ReadAttributes
                                                   | FileSystemRights.WriteAttributes
                                                   | FileSystemRights.Delete
                                                   | FileSystemRights.ReadPermissions
                                                   | FileSystemRights.Synchronize,
                                                   InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                                                   PropagationFlags.None, AccessControlType.Allow);

            directorySecurity.AddAccessRule(fsa);
            return directorySecurity;
        }
        #endregion
    }
}
