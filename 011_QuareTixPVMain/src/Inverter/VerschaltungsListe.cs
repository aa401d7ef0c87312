namespace QuareTix.PV.Main.Inverter
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using QuareTix.Common;
	using QuareTix.Common.Forms;
	using QuareTix.PV.Contracts;
	using QuareTix.PV.Contracts.Model;
	using QuareTix.PV.IoC;
	using QuareTix.PV.Main.DB;
	using QuareTix.PV.Main.ErrorHandling;
	using QuareTix.PV.Main.PvField;
	using QuareTix.PV.Main.Properties;


  /// <summary>
  /// List of all <see cref="PvSystem"/>s of the plant.
  /// </summary>
	public class VerschaltungsListe : List<PvSystem>
	{
    /// <summary>
    /// Calculates the <see cref="PvSystem"/> for a given module area id.
    /// </summary>
    /// <param name="anModuleAreaID">module area id.</param>
    /// <returns><see cref="PvSystem"/></returns>
    public PvSystem VsForModulArea(Guid anModuleAreaID)
    {
      // Returns the first system whose connected areas contain the id, or null if none does.
      return this.FirstOrDefault(verschaltung => verschaltung.ConnectedModulAreaIDs.Contains(anModuleAreaID));
    }

    public void RemoveVs(List<PvSystem> listOfVerschaltungen)
    {
      foreach (var verschaltung in listOfVerschaltungen)
        Remove(verschaltung);
    }

    /// <summary>
    /// Delete a <see cref="PvSystem"/> and all <see cref="WrObj"/> within it.
    /// </summary>
    /// <param name="modulfeldId">id of the module area</param>
    public void DeleteVs(Guid modulfeldId)
    {
      // The caller must pass an area that belongs to a system, since the result is dereferenced
      // without a null check.
      PvSystem deleteVs = VsForModulArea(modulfeldId);

      var list = deleteVs.ConnectedModulAreaIDs;
      // Every other area of the deleted system gets its own new system with a default inverter, so
      // only the given area loses its wiring.
      list.Remove(modulfeldId);
      foreach (var guid in list)
        New(guid);

      Remove(deleteVs);
    }

    /// <summary>
    /// Calculates the errors for this <see cref="VerschaltungsListe"/>.
    /// </summary>
    /// <param name="from3D">flag for 3d</param>
    /// <param name="areaList">List of module areas</param>
    /// <returns>List of Errors</returns>
    public List<Error> FehlerListe(bool from3D, ModuleAreaList areaList)
    {
      List<Error> toReturn = new List<Error>();

      if (!from3D)
      {
        if (ModelClass.Instance.InverterData.HasImportedAndChangedInverters)
          toReturn.Add(new Error(ErrorMessages.WechselrichterNichtImportiert, ErrorType.Info));

        if (ModelClass.Instance.PVModule.HasImportedAndChangedModuls)
          toReturn.Add(new Error(ErrorMessages.PVModuleNichtImportiert, ErrorType.Info));
      }

      // This also writes the per-phase counts back into every inverter, as a side effect.
      if (SchieflastUeberschritten())
        toReturn.Add(new Error(ErrorMessages.SchieflastUeberschritten, ErrorType.Warning));

      // check Phase for all Inverter
      if (!ModelClass.Instance.ACNetz.IsDreiPhasig && HasInverterWithMoreThanOnePhase)
      {
        toReturn.Add(new Error(ErrorMessages.DreiPhasigerWRbeiEinphasgemNetz, ErrorType.Info));
      }

      foreach (var anVS in this)
      {
        var area = areaList.AreaList(anVS.ConnectedModulAreaIDs);
        // One-based position used in messages; the prefix is left empty when only one system
        // exists, so a single design shows unnumbered messages.
        var count = IndexOf(anVS) + 1;
        var verschaltungsgrenzen = new VsGrenzen(anVS, area);
        var vsError = Count != 1
                        ? Resources.RS_Verschaltung + " " + count
                        : string.Empty;
        // Limit errors are collected once per inverter in the system, numbered from 1.
        for (int i = 0; i < anVS.Count; i++)
        {
          toReturn.AddRange(verschaltungsgrenzen.Errors(vsError, i + 1));
        }

        if (!area.IsEqual(anVS.Modulanzahl))
        {
          string message = string.Format(
            ErrorMessages.ModulabgleichNotwendig, area.Bezeichnung,
            area.ModulAnzahl, anVS.Modulanzahl);

          toReturn.Add(AddError(vsError, message));
        }

        if (!verschaltungsgrenzen.TrafoAnzahlMax())
        {
          toReturn.Add(AddWarning(vsError, ErrorMessages.TrafoNotwendig));
        }
      }

      return toReturn;
    }

    private bool SchieflastUeberschritten()
    {
      List<WrObj> anlWechselrichterList = ListWr;

      SchieflastResult schieflastResult = SchieflastFactory.CreateSchieflast(anlWechselrichterList).CalculateSchieflast();
      // When no unbalanced load could be calculated, the stored phase counts stay unchanged and no
      // warning is raised.
      if (schieflastResult.KeineSchieflastBerechnet) return false;

      // Results are matched to inverters by position, so the phase list must follow the same order
      // as ListWr.
      foreach (var anlWr in anlWechselrichterList)
      {
        var index = anlWechselrichterList.IndexOf(anlWr);
        anlWr.AnzahlPhase1 = schieflastResult.PhasenList[index].Phase1;
        anlWr.AnzahlPhase2 = schieflastResult.PhasenList[index].Phase2;
        anlWr.AnzahlPhase3 = schieflastResult.PhasenList[index].Phase3;
      }

      return schieflastResult.SchieflastUeberschritten;
    }

    private Error AddError(string vsError, string message)
    {
      if (vsError == string.Empty)
        return new Error(message, ErrorType.Info);
      else
        return new Error(vsError + ": " + message, ErrorType.Info);
    }

    private Error AddWarning(string vsError, string message)
    {
      if (vsError == string.Empty)
        return new Error(message, ErrorType.Warning);
      else
        return new Error(vsError + ": " + message, ErrorType.Warning);
    }

    /// <summary>
    /// Inserts a <see cref="PvSystem"/> into the <see cref="VerschaltungsListe"/>.
    /// </summary>
    /// <param name="areaList">The area list.</param>
    /// <param name="newVs">New verschaltung</param>
    /// <returns>The index.</returns>
    public int InsertVs(ModuleAreaList areaList, PvSystem newVs)
    {
      // Ordering uses only the first area of the first inverter; newVs must hold at least one
      // inverter with at least one tracker.
      Guid newModAreaID = newVs[0].ConnectedModulAreaIDs[0];
      int indexOfNewVS = areaList.Index(newModAreaID);

      for (int i = 0; i < Count; i++)
      {
        Guid currentModAreaID = this[i].ConnectedModulAreaIDs[0];
        int indexOfCurrentVS = areaList.Index(currentModAreaID);

        // Keeps the list ordered by area position: the new system goes before the first system
        // whose area comes later, otherwise at the end. Example: area indexes 0, 2, 5 and new 3
        // give insert index 2.
        if (indexOfNewVS < indexOfCurrentVS)
        {
          Insert(i, newVs);
          return i;
        }
      }

      Add(newVs);
      return Count - 1;
    }

    /// <summary>
    /// Checks if this <see cref="VerschaltungsListe"/> has an <see cref="WrObj"/> with more than one phase.
    /// </summary>
    public bool HasInverterWithMoreThanOnePhase
    {
      get
      {
        return this.Any(pvSystem => pvSystem.HasInverterWithMoreThanOnePhase);
      }
    }

    public int GenerateAnlagenWr(ModuleAreaList list, Products_PVInvGridConn aWr, ModuleAreaList allAreas)
    {
      var verschaltung = new PvSystem();
      WrObj toAdd = new WrObj { Inverter = new InverterWrapper(aWr), Haeufigkeit = 1 };

      var anzMpp = 0;
      // Trackers are spread across the given areas in order; once the areas run out, the remaining
      // trackers stay on the last area. Example: 4 trackers and 2 areas give areas A, B, B, B.
      for (int i = 0; i < aWr.Anzahl_MPP_Tracker; i++)
      {
        MPPTracker mpp = new MPPTracker(1, 9, list[anzMpp].ModulfeldId, toAdd.WrGuid);
        toAdd.MppListe.Add(mpp);
        if (anzMpp + 1 < list.Count)
          anzMpp++;
      }

      toAdd.AdaptMpPs();
      verschaltung.Add(toAdd);
      verschaltung.ForEach(vs => vs.AngleichenMppListe());

      return InsertVs(allAreas, verschaltung);
    }

    /// <summary>
    /// Creates a new <see cref="PvSystem"/> for a given module area id.
    /// </summary>
    /// <param name="modulfeldId">module area id.</param>
    public PvSystem New(Guid modulfeldId)
    {
      return New(ModelClass.Instance.PVModule.Modulfelder, modulfeldId);
    }

    /// <summary>
    /// Creates a new <see cref="PvSystem"/> for a given area and module area id.
    /// </summary>
    /// <param name="areaList"><see cref="areaList"/></param>
    /// <param name="modulfeldId">module area id.</param>
    public PvSystem New(ModuleAreaList areaList, Guid modulfeldId)
    {
      var nVs = new PvSystem();
      NewWr(nVs, modulfeldId);

      InsertVs(areaList, nVs);

      return nVs;
    }

    /// <summary>
    /// Creates a new <see cref="WrObj"/> for a given verschaltung and module area id.
    /// </summary>
    /// <param name="verschaltung"><see cref="PvSystem"/></param>
    /// <param name="modulfeldId">module area id.</param>
    public void NewWr(PvSystem verschaltung, Guid modulfeldId)
    {
      // A new wiring always starts with the default inverter and a count of 2.
      var newWr = new WrObj
        {
          Inverter = new InverterWrapper(new DatabaseWrapper().DefaultInverter(1)),
          Haeufigkeit = 2
        };
      MPPTracker mpp = new MPPTracker(1, 9, modulfeldId, newWr.WrGuid);
      newWr.MppListe.Add(mpp);
      newWr.AdaptMpPs();
      verschaltung.Add(newWr);

      newWr.AngleichenMppListe();
    }

    /// <summary>
    /// Copies a <see cref="PvSystem"/> for a given module area id.
    /// </summary>
    /// <param name="modulfeldId">original module area id.</param>
    /// <param name="newGuid">new module area id.</param>
    public void CopyVs(Guid modulfeldId, Guid newGuid)
    {
      PvSystem verschaltung = VsForModulArea(modulfeldId);
      PvSystem copiedAnlagenVerschaltung = new PvSystem();
      // A plant-wide inverter is rebuilt with a single tracker on the new area and a count of 1,
      // not copied; other systems are copied in full onto the new area.
      if (verschaltung.IsAnlagenWr)
      {
        WrObj newAnlagenWr = new WrObj() { Inverter = verschaltung[0].Inverter, Haeufigkeit = 1 };
        copiedAnlagenVerschaltung.Add(newAnlagenWr);
        MPPTracker anlagenMpp = new MPPTracker(1, 9, newGuid, newAnlagenWr.WrGuid);
        copiedAnlagenVerschaltung[0].MppListe.Add(anlagenMpp);
        copiedAnlagenVerschaltung[0].AdaptMpPs();

        // The copy is appended rather than inserted, so it is not placed in area order.
        Add(copiedAnlagenVerschaltung);

        copiedAnlagenVerschaltung.ForEach(vs => vs.AngleichenMppListe());
      }
      else
      {
        copiedAnlagenVerschaltung.Assign(verschaltung, newGuid);
        Add(copiedAnlagenVerschaltung);
      }
    }

    /// <summary>
    /// Get all <see cref="WrObj"/> of all <see cref="PvSystem"/> inside this <see cref="VerschaltungsListe"/>
    /// </summary>
    public List<WrObj> ListWr
    {
      get
      {
        List<WrObj> liste = new List<WrObj>();
        foreach (var verschaltung in this)
        {
          liste.AddRange(verschaltung);
        }
        return liste;
      }
    }

    /// <summary>
    /// Calculates all <see cref="WrObj"/> which are not in the given <see cref="PvSystem"/>
    /// </summary>
    /// <param name="selVerschaltung">the selected <see cref="PvSystem"/> </param>
    /// <returns>List of <see cref="WrObj"/></returns>
    public List<WrObj> Other(PvSystem selVerschaltung)
    {
      // Systems are compared with Equals, so the result depends on how PvSystem defines equality.
      var otherVs = this.Where(anVS => !anVS.Equals(selVerschaltung));

      return otherVs.SelectMany(anVS => anVS).ToList();
    }
	}
}
