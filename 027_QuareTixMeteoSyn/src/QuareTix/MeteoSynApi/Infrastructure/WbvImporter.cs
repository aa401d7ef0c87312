/*
 * Imports one .wbv weather file. It maps the file's header to a location and returns the stored ID
 * if that location already exists. Otherwise it copies the file into a per-country folder under
 * Weather and inserts a new row. Import sets the lp and sourceFileName fields that the private
 * helpers and GetTargetFileName read, so those helpers only work after Import has set them.
 */
using QuareTix.Common;
using QuareTix.MeteoSyn;
using PetaPoco;
using System;
using System.IO;

namespace QuareTix.MeteoSynApi.Infrastructure {
  public class WbvImporter {
    private readonly Database db;
    private readonly string meteoSynDir;
    private Location lp;
    private string sourceFileName;

    public WbvImporter(string meteoSynDir, Database db) {
      // All imported files go below the Weather subfolder of the given directory.
      this.meteoSynDir = Path.Combine(meteoSynDir, "Weather");
      this.db = db;
    }

    public Guid Import(string importWBV) {
      sourceFileName = importWBV;
      var wf = WbvFileReader.GetFileContent(importWBV);
      lp = WbvLocationMapper.WbvToLocation(wf.Header);
      var locIdQ = new LocationIsInDb(db) { Location = lp };
      var existingId = locIdQ.Execute();
      if (existingId != Guid.Empty) {
        // For an existing location, the database row is updated only when its stored file name is
        // empty: the file is copied as for a new location and its name added.
        AddFileNameToLocationIfEmpty(existingId);
        return existingId;
      }

      return SaveLocation(importWBV);
    }

    private Guid SaveLocation(string source) {
      lp.FileName = GetTargetFileName();
      if (!File.Exists(lp.FileName)) {
        try {
          // A failed copy is ignored, so the row is still inserted with the target path even when
          // no file was written there.
          File.Copy(source, lp.FileName);
        } catch (Exception) {
        }
      }
      var q = new LocationInsertQuery(db) { Location = lp };
      return q.Execute();
    }

    private void AddFileNameToLocationIfEmpty(Guid id) {
      var stored = new LocationGetQuery(db) { ID = id }.Execute();
      if (string.IsNullOrEmpty(stored.FileName)) {
        stored.FileName = GetTargetFileName();
        if (!File.Exists(stored.FileName)) {
          File.Copy(sourceFileName, stored.FileName);
        }
        var uq = new LocationUpateQuery(db) { Location = stored };
        uq.Execute();
      }
    }

    private string GetTargetFileName() {
      // Country must not be null; it is upper-cased for the folder name. For example, country de
      // and source C:\x\a.wbv give Weather\DE\a.wbv under the given directory.
      var targetDir = Path.Combine(meteoSynDir, lp.Country.ToUpper());
      if (!Directory.Exists(targetDir)) {
        Directory.CreateDirectory(targetDir);
      }

      var fileName = Path.GetFileName(sourceFileName);
      var targetName = Path.Combine(targetDir, fileName);
      return targetName;
    }
  }
}
