/*
 * Keeps a location database in step with .wbv weather files on disk. The header of each file is
 * read with WbvHeaderReader and mapped to a Location by WbvLocationMapper. A single import copies
 * a file into a per-country folder and then inserts its location. ReCreateDatabase rebuilds the
 * table from the existing rows and a recursive scan of a folder. All database work goes through
 * injected query objects whose input property must be set before Execute. Results reach the user
 * through DomainEvents and LastMessage, and a row with a fixed marker ID records that a rebuild
 * has run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using QuareTix.Common;
using QuareTix.MeteoSynModul.Database;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class WbvLocationModel
    {
        /// <summary>
        /// One logger is shared by every instance.
        /// </summary>
        private static readonly log4net.ILog _log = log4net.LogManager.GetLogger(typeof(WbvLocationModel));
        private readonly AllLocationsQuery _allLocationsQuery;
        private readonly LocationInsertQuery _locationInsertQuery;
        private readonly LocationUpateQuery _locationUpateQuery;
        private readonly LocationsDeleteQuery _locationsDeleteQuery;
        private readonly LocationsInsertListQuery _locationsInsertListQuery;
        private readonly LocationsUpdateListQuery _locationsUpdateListQuery;
        private readonly LocationGetQuery _locationGetQuery;
        /// <summary>
        /// ID of the marker row that MarkAsOldInstallation writes and IsOldInstallation looks up;
        /// changing it would stop existing databases from being recognised.
        /// </summary>
        private readonly Guid _dummy = new Guid("5F16C9A4-3102-4DEA-B679-06EBE0E07B64");

        /// <summary>
        /// Set only by GetDestinationFileName, to the country exactly as read from the header, not
        /// upper-cased.
        /// </summary>
        public string LastImportedCountry { get; private set; }
        /// <summary>
        /// The Notice raised after a successful single-file import shows whatever this holds at
        /// that moment.
        /// </summary>
        public string LastMessage { get; private set; }

        public WbvLocationModel(AllLocationsQuery allLocationsQuery, LocationsDeleteQuery locationsDeleteQuery, LocationUpateQuery locationUpateQuery, LocationInsertQuery locationInsertQuery, LocationsUpdateListQuery locationsUpdateListQuery, LocationGetQuery locationGetQuery, LocationsInsertListQuery locationsInsertListQuery)
        {
            _allLocationsQuery = allLocationsQuery;
            _locationsDeleteQuery = locationsDeleteQuery;
            _locationUpateQuery = locationUpateQuery;
            _locationInsertQuery = locationInsertQuery;
            _locationsUpdateListQuery = locationsUpdateListQuery;
            _locationGetQuery = locationGetQuery;
            _locationsInsertListQuery = locationsInsertListQuery;
        }

        public void DeleteLocation(Location loc)
        {
            try
            {
                // The file is removed from disk here, but no database row is deleted by this
                // method. Any exception, such as a null DSource or a locked file, is logged and
                // swallowed, so callers cannot tell that the delete failed.
                if (File.Exists(loc.FileName))
                {
                    File.Delete(loc.FileName);
                }
                if (loc.DSource.Contains("MeteoSyn"))
                {
                }
            }
            catch (Exception exception)
            {
                _log.Error("Delete failed", exception);
            }
        }

        public string GetDestinationFileName(string sourceFileName, string destinationPath)
        {
            // The folder is derived from the source file's own header, e.g. country "deu" with
            // path D gives D\DEU\ followed by the source's file name.
            WbvHeader wbvHeader = WbvHeaderReader.GetHeader(sourceFileName);

            Location loc = WbvLocationMapper.WbvToLocation(wbvHeader);
            // A header without a country yields null, which the caller treats as a failed import.
            if (loc.Country == null)
            {
                return null;
            }

            string lfolder = Path.Combine(destinationPath, loc.Country.ToUpper());
            if (!Directory.Exists(lfolder))
            {
                Directory.CreateDirectory(lfolder);
            }

            string destFile = Path.GetFileName(sourceFileName);
            LastImportedCountry = loc.Country;

            return Path.Combine(lfolder, destFile);
        }

        public bool ImportWbv(string wbvfile)
        {
            // Both input checks raise ErrorOccured and return false without touching the database.
            if (string.IsNullOrEmpty(wbvfile))
            {
                _log.Error("wbvfile is empty");
                DomainEvents.Raise(new ErrorOccured { Message = Resources.WbvImportModel_ImportWbv_Kein_gültiger_Pfad });
                return false;
            }

            if (!File.Exists(wbvfile))
            {
                _log.Error("wbvfile does not exist");
                DomainEvents.Raise(new ErrorOccured { Message = Resources.WbvImportModel_ImportWbv_File_existiert_nicht });
                return false;
            }
            try
            {
                WbvHeader wbvHeader = WbvHeaderReader.GetHeader(wbvfile);
                Location loc = WbvLocationMapper.WbvToLocation(wbvHeader);
                // The row records the path passed in, so after a copy-based import it points at
                // the copy.
                loc.FileName = wbvfile;
                // This also raises LocationIsSelected for the new location, so it becomes the
                // current selection.
                SaveLocationsToDatabase(new List<Location> { loc });
                DomainEvents.Raise(new Notice { Message = LastMessage });
                return true;
            }
            catch (Exception exception)
            {
                _log.Error("importWbv failed", exception);
                LastMessage = exception.Message;
                DomainEvents.Raise(new Notice { Message = LastMessage });
                return false;
            }
        }

        /// <summary>
        /// The order of steps is: destination name, existing-file check, copy, then single-file
        /// import of the copy. The result is that of the inner import.
        /// </summary>
        public bool ImportWbv(string wbv, string destinationPath)
        {
            string fileName = GetDestinationFileName(wbv, destinationPath);
            if (string.IsNullOrEmpty(fileName))
            {
                DomainEvents.Raise(new ErrorOccured { Message = "Import failed" });
                _log.Error("ImportWbv failed");
                LastMessage = Resources.WbvLocationModel_ImportWbv_import_failed;
                return false;
            }

            if (File.Exists(fileName))
            {
                DomainEvents.Raise(new ErrorOccured { Message = Resources.WbvLocationModel_ImportWbv_Import_failed___File_allready_exists });
                _log.Error("Import failed - File allready exists");
                LastMessage = Resources.WbvLocationModel_ImportWbv_Import_failed___File_allready_exists;
                return false;
            }
            try
            {
                // The overwrite flag is true; an existing file of the same name in the country
                // folder is already rejected above.
                File.Copy(wbv, fileName, true);
                // The success text is set before the inner import so that its Notice shows it; if
                // the inner import fails, it overwrites LastMessage with the exception text.
                LastMessage = Resources.WbvLocationModel_ImportWbv_import_successful;
                return ImportWbv(fileName);
            }
            catch (Exception exception)
            {
                _log.Error("ImportWbv failed", exception);
                LastMessage = Resources.WbvLocationModel_ImportWbv_import_failed;
                return false;
            }
        }

        public string ReCreateDatabase(string meteoFolder, IProgress<RefreshDbProgress> progress)
        {
            // ReCreateDatabaseAsync runs on the calling thread, so this call blocks until the
            // whole rebuild ends.
            return ReCreateDatabaseAsync(meteoFolder, progress);        
        }

        public string ReCreateDatabaseAsync(string meteoFolder, IProgress<RefreshDbProgress> progress)
        {
            // The rebuild loads all rows, clears the file names of WMO rows whose files are gone,
            // deletes every loaded row and reinserts the WMO rows. It then scans the folder,
            // inserts new non-WMO files and finally writes the marker row.
            List<Location> allLocations = _allLocationsQuery.Execute();
            progress.Report(new RefreshDbProgress { Text = "", Count = 20 });
            IEnumerable<Location> allWmoLocationsDistinct =
                allLocations.Where(wmoDistinct => !string.IsNullOrEmpty(wmoDistinct.WmoId)).Distinct();
            IEnumerable<Location> allWmoLocations =
                allWmoLocationsDistinct.Where(
                    wmoLocation => !string.IsNullOrEmpty(wmoLocation.WmoId));

            // Only WMO rows with a non-empty file name whose file no longer exists are picked.
            // These are the same objects that are reinserted later, so their cleared FileName
            // carries through to the reinserted rows.
            var wmoToUpdate =
                allWmoLocations.Where(
                    wmoDel =>
                    (wmoDel.FileName != null && !wmoDel.FileName.Equals(String.Empty)) &&
                    !File.Exists(wmoDel.FileName)).ToArray();


            for (var i = 0; i < wmoToUpdate.Count(); i++)
            {
                wmoToUpdate[i].FileName = string.Empty;
            }
            progress.Report(new RefreshDbProgress { Text = "", Count = 100 });
            _locationsUpdateListQuery.Locations = wmoToUpdate;
            _locationsUpdateListQuery.Execute();
            progress.Report(new RefreshDbProgress { Text = "", Count = 200 });

            try
            {
                allLocations.Where(nonWmo => string.IsNullOrEmpty(nonWmo.WmoId)).ToList();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Message);
            }
            progress.Report(new RefreshDbProgress { Text = "", Count = 300 });
            // Every row loaded at the start is deleted. Non-WMO entries come back only if their
            // file is found in the scan below.
            _locationsDeleteQuery.Locations = allLocations;
            _locationsDeleteQuery.Execute();
            progress.Report(new RefreshDbProgress { Text = "", Count = 40 });
            // allWmoLocations is a lazy query over allLocations and is evaluated again at this
            // point.
            _locationsInsertListQuery.Locations = allWmoLocations;
            _locationsInsertListQuery.Execute();

            progress.Report(new RefreshDbProgress { Text = "", Count = 500 });
            var folder = new DirectoryInfo(meteoFolder);
            // Searches meteoFolder and all of its subfolders for .wbv files.
            FileInfo[] files = folder.GetFiles("*.wbv", SearchOption.AllDirectories);
            progress.Report(new RefreshDbProgress { Text = "", Count = 600 });
            var locations = new List<Location>();
            string endFile = string.Empty;
            int ii;
            ii = 0;
            // Errors for one file are logged at debug level and that file is skipped, so a single
            // unreadable header does not stop the scan.
            foreach (FileInfo info in files)
            {
                try
                {
                    ii++;
                    WbvHeader wbvHeader = WbvHeaderReader.GetHeader(info.FullName);
                    Location loc = WbvLocationMapper.WbvToLocation(wbvHeader);
                    // endFile is what the method returns: the path of the last file read, replaced
                    // by the location's name when that file qualifies.
                    endFile = info.FullName;
                    loc.FileName = info.FullName;
                    // Only named files without a WMO id are added. A file without DSource passes
                    // the DSource test and is added as well.
                    if ((loc.Name != null) && (string.IsNullOrEmpty(loc.WmoId)) && 
                        ((loc.DSource == null) || (loc.DSource != "Meteonorm 7") | (!loc.DSource.Contains("Meteonorm"))))
                    {
                        endFile = loc.Name;
                        var hit = new Location();


                        if (endFile.Contains("aabat"))
                        {
                            if (System.Diagnostics.Debugger.IsAttached)
                                System.Diagnostics.Debugger.Break();
                            allWmoLocations.Where(a => a.Name.Contains("Adapa")).FirstOrDefault();
                        }

                        // A file is skipped when a WMO row has the same Country, DSource and Name,
                        // compared case-sensitively. A null Country or DSource on a WMO row throws
                        // here, and the catch below then skips the file.
                        List<Location> hits =
                            allWmoLocations.Where(
                                e =>
                                e.Country.Equals(loc.Country) && e.DSource.Equals(loc.DSource) &&
                                e.Name.Equals(loc.Name)).ToList();
                        if (!hits.Any())
                        {
                            locations.Add(loc);
                            // Count here is the running file number ii, not one of the fixed step
                            // values reported elsewhere.
                            progress.Report(new RefreshDbProgress {Text = loc.Name, Count = ii});
                        }
                    }
                }
                catch (Exception ex)
                {
                    _log.Debug(ex);
                }
            }

            progress.Report(new RefreshDbProgress { Text = "", Count = 700 });
            _locationsInsertListQuery.Locations = locations;
            _locationsInsertListQuery.Execute();
            progress.Report(new RefreshDbProgress { Text = "", Count = 800 });

            // After a rebuild the marker row exists, so IsOldInstallation returns true from then
            // on.
            MarkAsOldInstallation();
            // The final report carries the number of .wbv files found as its text and leaves Count
            // at its default.
            progress.Report(new RefreshDbProgress {Text = files.Length.ToString()});
            return endFile;
        }

        /// <summary>
        /// Each location is inserted through the same insert query. Afterwards LocationIsSelected
        /// is raised with the last location, or with null when the list is empty.
        /// </summary>
        public void SaveLocationsToDatabase(IList<Location> locations)
        {
            Location lastLoc = null;
            foreach (Location loc in locations)
            {
                _locationInsertQuery.Location = loc;
                lastLoc = loc;
                _locationInsertQuery.Execute();
            }
            DomainEvents.Raise(new LocationIsSelected { Location = lastLoc });
        }

        public void UpdateLocation(Location location)
        {
            _locationUpateQuery.Location = location;
            _locationUpateQuery.Execute();
        }

        /// <summary>
        /// Returns true when a row with the marker ID exists.
        /// </summary>
        public bool IsOldInstallation()
        {
            _locationGetQuery.ID = _dummy;
            Location loc = _locationGetQuery.Execute();
            return (loc != null);
        }

        public void MarkAsOldInstallation()
        {
            var markLocation = new Location();
            markLocation.ID = _dummy;
            _locationInsertQuery.Location = markLocation;
            // Any insert failure is ignored, so repeated calls do not throw.
            try
            {
                _locationInsertQuery.Execute();
            }
#pragma warning disable 168
            catch (Exception e)
#pragma warning restore 168
            {
            }
        }
    }
}
