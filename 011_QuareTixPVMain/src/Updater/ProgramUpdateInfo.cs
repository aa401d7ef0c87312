/*
 * Carries the identifying data of an installed program (name, version, serial number, language,
 * profile hash, database version and database date) as plain get/set properties. The properties do
 * no checking or conversion.
 */
namespace QuareTix.PV.Main.Updater
{
    public class ProgramUpdateInfo
    {
        private int _databaseUnixDate;
        /// <summary>
        /// The string fields stay null until they are assigned; nothing here replaces a missing
        /// value with an empty one.
        /// </summary>
        private string _databaseVersion;
        private string _language;
        private string _profileHash;
        private string _programName;
        private string _programVersion;
        private string _serialNumber;

        /// <summary>
        /// The database date is held as a 32-bit int and reads 0 until it is set.
        /// </summary>
        public int DatabaseUnixDate
        {
            get => _databaseUnixDate;
            set => _databaseUnixDate = value;
        }

        public string DatabaseVersion
        {
            get => _databaseVersion;
            set => _databaseVersion = value;
        }

        public string Language
        {
            get => _language;
            set => _language = value;
        }

        public string ProfileHash
        {
            get => _profileHash;
            set => _profileHash = value;
        }

        public string ProgramName
        {
            get => _programName;
            set => _programName = value;
        }

        public string ProgramVersion
        {
            get => _programVersion;
            set => _programVersion = value;
        }

        public string SerialNumber
        {
            get => _serialNumber;
            set => _serialNumber = value;
        }
    }
}
