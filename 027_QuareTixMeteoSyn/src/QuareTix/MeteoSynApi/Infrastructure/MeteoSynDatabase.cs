/*
 * Rebuilds the Location table from its own rows and from the .wbv weather files under the meteo
 * folder. A marker row with a fixed ID records that a rebuild has run. Initialize keeps the WMO
 * locations, blanks their stale file names, deletes every row, reinserts the WMO locations and
 * then adds the .wbv locations. The database file is backed up first and restored if any of these
 * steps throws.
 */
using QuareTix.Common;
using QuareTix.MeteoSyn;
using QuareTix.MeteoSyn.Database;
using PetaPoco;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace QuareTix.MeteoSynApi.Infrastructure {
  internal class MeteoSynDatabase {
    private readonly Database database;
    private readonly string meteoFolder;

    public MeteoSynDatabase(Database database, string meteoFolder) {
      this.database = database;
      this.meteoFolder = meteoFolder;
    }

    public void Initialize(bool force) {
      // If the marker row exists, a rebuild has already run; force makes it run again anyway.
      var query = new LocationGetQuery(database) { ID = new Guid("00000000-0000-0000-0000-000000000001") };
      var loc = query.Execute();

      if (loc == null || force) {
        var path = Path.Combine(meteoFolder, "MeteoSyn.sdf");
        var temp = path + ".temp";
        // Copies MeteoSyn.sdf to MeteoSyn.sdf.temp, overwriting any older backup, before anything
        // changes.
        File.Copy(path, temp, true);
        try {
          var q = new AllLocationsQuery(database);
          var allLocations = q.Execute();
          // wmos is a lazy query over allLocations that later steps evaluate again. It yields the
          // same Location objects each time, so file names blanked in RemoveFilesFromLocations
          // carry over into the reinsert.
          var wmos = FilterLocationByWmo(allLocations);
          RemoveFilesFromLocations(wmos);
          DeleteLocations(allLocations);
          InsertWmoLocations(wmos);
          ImportWbvLocationsToDB(meteoFolder);
        } catch (Exception) {
          // A failed rebuild is restored from the backup and passed on to the caller, so the
          // marker insert below is skipped.
          File.Copy(temp, path, true);
          File.Delete(temp);
          throw;
        }
        File.Delete(temp);

        loc = new Location();
        loc.ID = new Guid("00000000-0000-0000-0000-000000000001");
        var import = new LocationInsertQuery(database) { Location = loc };
        import.Execute();
      }
    }

    private void ImportWbvLocationsToDB(string c) {
      var locs = GetLocationWbv(c);
      var importQuery = new LocationsInsertListQuery(database) { Locations = locs };
      importQuery.Execute();
    }

    private static IEnumerable<Location> FilterLocationByWmo(List<Location> allLocations) {
      var wmos = allLocations.Where(c => !string.IsNullOrEmpty(c.WmoId)).Distinct().Where(c => !string.IsNullOrEmpty(c.WmoId));
      return wmos;
    }

    /// <summary>
    /// Reads the header of every .wbv file anywhere below the folder. It keeps a location only when
    /// it has a name and no WmoId, and its DSource is neither msyn nor contains
    /// WbvFromSixYearsImport. Files that fail to read are logged and skipped.
    /// </summary>
    private static List<Location> GetLocationWbv(string c) {
      var di = new DirectoryInfo(c);
      var ar = di.GetFiles("*.wbv", SearchOption.AllDirectories);

      var locs = new List<Location>();
      foreach (var item in ar) {
        try {
          var hdr = WbvHeaderReader.GetHeader(item.FullName);
          var loc = WbvLocationMapper.WbvToLocation(hdr);
          loc.FileName = item.FullName;
          if (loc.Name != null && string.IsNullOrEmpty(loc.WmoId) && (loc.DSource != "msyn" && (loc.DSource == null || !loc.DSource.Contains("WbvFromSixYearsImport")))) {
            locs.Add(loc);
          }
        } catch (Exception ex) {
          Console.WriteLine(ex.Message);
        }
      }
      return locs;
    }

    private void InsertWmoLocations(IEnumerable<Location> wmos) {
      var importQuery = new LocationsInsertListQuery(database) { Locations = wmos };
      importQuery.Execute();
    }

    private void DeleteLocations(List<Location> allLocations) {
      var delQuery = new LocationsDeleteQuery(database) { Locations = allLocations };
      delQuery.Execute();
    }

    private void RemoveFilesFromLocations(IEnumerable<Location> wmos) {
      // Selects locations whose non-empty FileName points to a file that no longer exists, and
      // writes them back with the file name blanked.
      var locs = wmos.Where(c => (c.FileName != null && !c.FileName.Equals(string.Empty)) & !File.Exists(c.FileName)).ToArray();
      for (int i = 0; i < locs.Count(); i++) {
        locs[i].FileName = string.Empty;
      }
      var updQuery = new LocationsUpdateListQuery(database) { Locations = locs };
      updQuery.Execute();
    }
  }
}
