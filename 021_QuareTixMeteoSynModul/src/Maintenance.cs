/*
 * Checks and prepares the module's local setup: location files, the database file, the climate
 * data folder and registry keys. When the configured database is missing, it copies a bundled
 * database into place. The static checks read and store paths through ConfigurationHelper.
 * Instance members forward to the WbvLocationModel given to the constructor.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Microsoft.Win32;

namespace QuareTix.MeteoSynModul
{
	public class Maintenance
	{
		private static string _meteosynmodul2Sdf;
		private static string _meteosynmodulSdf;
		private readonly WbvLocationModel _wbvLocationModel;

		public Maintenance(WbvLocationModel wbvLocationModel)
		{
			_wbvLocationModel = wbvLocationModel;
		}

		/// <summary>
		/// Returns false at the first location whose FileName does not exist; an empty list gives
		/// true.
		/// </summary>
		public static bool AllFilesExists(List<Location> locations)
		{
			foreach (var location in locations)
			{
				if (!File.Exists(location.FileName))
					return false;
			}

			return true;
		}

		public static bool CheckDbFile()
		{
			string sdf = ConfigurationHelper.GetDbPath();
			return File.Exists(sdf);
		}

		public static bool CheckMeteoInstallation()
		{
			// A configured path counts as installed without checking the folder. Only when none is
			// configured does it look for a Meteo folder under the GetGardazoPath path and save
			// it.
			string path = ConfigurationHelper.GetMeteoPath(@"Meteo");

			if (path != string.Empty) return true;
			return GuessMeteoPath();
		}

		public static void CopyMasterDBIfNecessary()
		{
			try
			{
				if (!CheckDbFile())
				{
					// The bundled database is looked for in a db folder beside the running
					// assembly. The destination is a fixed subfolder of My Documents that is not
					// created here, so a missing folder makes File.Copy throw into the catch
					// below.
					string codeBase = Assembly.GetExecutingAssembly().Location;
					string path = Path.GetDirectoryName(codeBase);
					path = Path.Combine(path, "db");

					string aPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments);
					string destDir = Path.Combine(aPath, @"Gardazo DalreRel\MeteoSynModul");


					_meteosynmodulSdf = "meteosyn.sdf";
					if (File.Exists(Path.Combine(path, _meteosynmodulSdf)))
					{
						File.Copy(Path.Combine(path, _meteosynmodulSdf), Path.Combine(destDir, _meteosynmodulSdf), true);
						File.Copy(Path.Combine(path, _meteosynmodulSdf), Path.Combine(destDir, @"_new"), true);
						ConfigurationHelper.SetDbPath(Path.Combine(destDir, _meteosynmodulSdf));
					}

					// Repeats the copy under the second name field. It overwrites the same
					// destination file, adds a _new2 copy and stores the path through SetDbPath2.
					_meteosynmodul2Sdf = "meteosyn.sdf";
					if (File.Exists(Path.Combine(path, _meteosynmodul2Sdf)))
					{
						File.Copy(Path.Combine(path, _meteosynmodul2Sdf), Path.Combine(destDir, _meteosynmodulSdf), true);
						File.Copy(Path.Combine(path, _meteosynmodul2Sdf), Path.Combine(destDir, @"_new2"), true);
						ConfigurationHelper.SetDbPath2(Path.Combine(destDir, _meteosynmodul2Sdf));
					}
				}
			}
			catch (Exception e)
			{
                log.Warn(e.ToString());
                log.Warn(e.Message);
			}
		}

		public bool IsOldInstallation()
		{
			return _wbvLocationModel.IsOldInstallation();
		}

		public static bool RegistryEntryExist(string entry)
		{
			// OpenSubKey returns null for a missing key under HKEY_LOCAL_MACHINE; the key is
			// opened only to test that it exists and is disposed right away.
			using (var regKey = Registry.LocalMachine.OpenSubKey(entry))
			{
				if (regKey != null)
				{
					return true;
				}
			}
			return false;
		}

		public string RefillDatabase(string meteoFolder, IProgress<RefreshDbProgress> progress)
		{
			// An empty folder shows a message and then returns an empty string; a null folder
			// throws here.
			if (meteoFolder.Length == 0)
			{
			    System.Windows.Forms.MessageBox.Show(Properties.Resources.MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_);
			}
			else
			{
				return _wbvLocationModel.ReCreateDatabase(meteoFolder, progress);
			}

            return "";
		}

		private static bool GuessMeteoPath()
		{
			var path = Path.Combine(ConfigurationHelper.GetGardazoPath(), @"Meteo");
			return Directory.Exists(path) && ConfigurationHelper.WriteMeteoPath(path);
		}

		public void MarkAsOldInstallation()
		{
			_wbvLocationModel.MarkAsOldInstallation();
		}

        private static readonly log4net.ILog log = log4net.LogManager.GetLogger(typeof(Maintenance));

	}
}
