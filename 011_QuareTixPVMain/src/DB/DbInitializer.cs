using System.IO;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// Sets up the database access (IoC container with the user's product and consumption databases
    /// and this program's classes) once; later calls find it ready.
    /// </summary>
    public class DbInitializer
    {
        private static DbInitializer _instance;

        private bool _initialized;

        private DbInitializer()
        {
        }

        public static DbInitializer GetInstance()
        {
            return _instance ?? (_instance = new DbInitializer());
        }

        public void InitializeDB()
        {
            if (_initialized)
            {
                return;
            }

            IoCFactory.Initzialize(new IoCFactoryConfiguration
            {
                SdfFilePath = ConfigInfo.DbUserPath,
                ConsumptionSdfFilePath = ConfigInfo.DbUserPathConsumption,
                ExeName = Path.GetFileNameWithoutExtension(ProgramInfo.ExeName)
            });
            _initialized = true;
        }
    }
}
