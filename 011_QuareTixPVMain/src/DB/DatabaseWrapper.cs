using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System.Data.OleDb;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.IoC;
using System.Xml.Linq;
using System.Data.SqlServerCe;
using QuareTix.PV.DB;

namespace QuareTix.PV.Main.DB
{
  // A wrapper class to handle all db operations
  public class DatabaseWrapper
  {
    // Landliste wird aus der die Datenbank geladen
    public List<ICountry> CountryList
    {
      get
      {
        using (var model = IoCFactory.Resolve<PvDbContext>())
          return model.CountrySet.OrderBy(x => x.Name).ToList<ICountry>();
      }
    }

    // gets the Companies as a List<DdItem> of Id and Name for the public variable
    // a boolean depending on if it should be the favorites or all.
    public List<DdItem> CompanyList(bool onlyFavorites)
    {
      var service = new ProductService2();
      var dict = service.GetAllCompanyOrCountryForId(DBProductTypeInfo.InvGridConId);
      if (onlyFavorites)
        dict = service.FilterCompanies(dict);
      List<DdItem> items = dict.Select(kvp => new DdItem { Id = kvp.Key, Name = kvp.Value }).OrderBy(a => a.Name).ToList();
      return items;
    }

    // Verschaltung anlegen wenn es eine gibt
    public void LoadVerschaltung(PvSystem verschaltung)
    {
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        // Each inverter's database entry is attached to this context before it is added to the
        // save XML list.
        foreach (WrObj anInv in verschaltung)
        {
          model.Attach(anInv.Inverter.DbInverter);

          Save.AddDbEntryToSaveXmlList(anInv.Inverter.Id, anInv.Inverter.DbInverter, model);
        }
      }
    }

    // gets the list of all names of Inverters as DdItems of Id and Name
    // with a filter for Manufacturer and if only the Favorites should be 
    // loaded or all of them
    public List<DdItem> InverterNamen(Guid compId, bool onlyFavorites, ModuleAreaList mal)
    {
      var service = new ProductService2();
      IEnumerable<DbFastDataset2ViewModel> list = service.GetAllDataSetsFromProductType(DBProductTypeInfo.InvGridConId).Where(x => x.CompanyOrCountryId.Equals(compId));
      if (onlyFavorites)
        list = service.FilterProducts(list);
      List<DdItem> items = list.Select(a => new DdItem { Id = a.ProductOrTariffId, Name = a.ProductOrTariffName }).ToList();
      return FilterBestInverter(items, mal);
    }

    // filters the inverters and returns only those that are suitable for the 
    // number of generators, most importantly it filters for the number of MPPs in 
    // the corresponding dimensioning rules
    private List<DdItem> FilterBestInverter(List<DdItem> input, ModuleAreaList a)
    {
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        List<Guid> idList = input.Select(x => x.Id).ToList();
        // ToDictionary throws on duplicate ids, so the input list must hold each id only once.
        Dictionary<Guid, DdItem> dict = input.ToDictionary(x => x.Id, x => x);
        var query = model.Products.OfType<Products_PVInvGridConn>()
          .Include(x => x.Company).Include(x => x.InvMPP)
          .Where(x => idList.Contains(x.ID)).Select(x => x);
        // Ids with no matching grid-connected inverter in the database are never visited here, so
        // they stay in the result unfiltered.
        foreach (var anInverter in query)
        {
          if (IsSuitable(anInverter, a))
            continue;
          dict.Remove(anInverter.ID);
        }
        // The order of the input is kept by neither the dictionary nor the query, so callers must
        // not rely on it.
        List<DdItem> filteredData = dict.Select(kvp => kvp.Value).ToList();
        return filteredData;
      }
    }

    // filters the good list into the favorites or all list depending on the 
    // previously saved values
    public bool WechselrichterAuswahl(ModuleAreaList areaList)
    {
      PVDBViewLoader l = new PVDBViewLoader();
      IniObj inst = IniObj.Instance;
      var oldIdDict = inst.LastSelectedInverters;
      var oldIdList = oldIdDict.Select(x => x.Key).ToList();
      var result=l.LoadGridConsWithSelectionList(oldIdList, GetFilter( areaList));
      // On failure the stored selection is left untouched.
      if (!result)
        return result;
      // The selection is rebuilt with every previous id marked true; stale false flags from an
      // earlier FilterList are dropped.
      oldIdDict.Clear();
      foreach (var id in oldIdList)
      {
        oldIdDict.Add(id,true);
      }
      return result;
    }

    // drops the remembered inverter selection entries whose inverter is no longer in the
    // database (deleted in the product database window)
    public void SelectedInvertersStillExists()
    {
      var oldIdDict = IniObj.Instance.LastSelectedInverters;
      if (oldIdDict.Count == 0)
        return;
      var oldIdList = oldIdDict.Keys.ToList();
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        var existing = new InverterGridConService(model).GetInverterQuery().Where(x => oldIdList.Contains(x.ID)).Select(x => x.ID).ToList();
        foreach (var anId in oldIdList.Where(anId => !existing.Contains(anId)))
        {
          oldIdDict.Remove(anId);
        }
      }
    }

    public void FilterList(ModuleAreaList areaList)
    {
      var oldIdDict = IniObj.Instance.LastSelectedInverters;
      var inputList = oldIdDict.Select(anId => new DdItem { Id = anId.Key, Name = "" }).ToList();
      var outputList = FilterBestInverter(inputList, areaList);
      var outputIdList = outputList.Select(a => a.Id);
      foreach (var anId in inputList)
      {
        // Ids are kept with a false flag instead of being removed, so they reappear once the
        // module areas fit again.
        oldIdDict[anId.Id] = outputIdList.Contains(anId.Id);
      }

    }

    // puts the given attributes of an inverter in the right place
    public void Description(Products_PVInvGridConn anInverter)
    {
      PVDBViewLoader lader = new PVDBViewLoader();
      lader.LoadInvGridEditViewInfo(anInverter);
    }

    // gets the selected inverters from the database 
    public List<Products_PVInvGridConn> AllInverters(bool auswahlHasChanged, ModuleAreaList moduleAreaList)
    {
      if (auswahlHasChanged)
        FilterList(moduleAreaList);
      // Only ids flagged true by FilterList or WechselrichterAuswahl are loaded.
      var oldIdList = IniObj.Instance.LastSelectedInverters.Where(anId => anId.Value).Select(anId => anId.Key).ToList();
      // With no selection the database is not opened at all.
      if (oldIdList.Count == 0)
        return new List<Products_PVInvGridConn>();
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        var invService = new InverterGridConService(model);
        List<Products_PVInvGridConn> inverters = invService.GetInverterQuery().Where(x => oldIdList.Contains(x.ID)).ToList();
        return inverters;
      }
    }

    // the filter for choosing an inverter depending on the dimensioning rules
    public Func<IProduct, bool> GetFilter(ModuleAreaList list)
    {
      return p =>
      {
        // Products of other types pass the filter so that it only restricts grid-connected
        // inverters.
        if (!(p is Products_PVInvGridConn))
          return true;
        var inv = p as Products_PVInvGridConn;
        return IsSuitable(inv, list);
      };
    }

    // gets the "default" value for the inverter based on the number of DC inputs
    public Products_PVInvGridConn DefaultInverter(int anzMPP)
    {
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        var invService = new InverterGridConService(model);
        // Inverters of the default company are preferred; if none has exactly anzMPP inputs, any
        // company's first match is used, and null comes back when no inverter has that count.
        var inverter = invService.GetInverterQuery()
            .Where(x => x.Company.ID == DBQuareTixDefaults.Company &&
                        x.InvMPP.Count == anzMPP).FirstOrDefault();
        if (inverter != null)
          return inverter;

        return
      invService.GetInverterQuery().Where(x => x.InvMPP.Count == anzMPP).FirstOrDefault();
      }
    }
    
    public Products_PVInvGridConn LoadInverter(Guid id)
    {
      using (var model = IoCFactory.Resolve<PvDbContext>())
      {
        var invService = new InverterGridConService { Context = model };
        return invService.GetInverterFromId(id);
      }
    }
    public Products_PVInvGridConn LoadInverter(string id)
    {
      // The string must be in a Guid format, otherwise the Guid constructor throws.
      return LoadInverter(new Guid(id));
    }

    // filters the inverter with parameters of the program (countries) and the Dimensioning rules
    private bool IsSuitable(Products_PVInvGridConn inv, ModuleAreaList list)
    {
      var programData = ModelClass.Instance.ACNetz;
      if (!ModelClass.Instance.SystemData.Has3D)
      {

        // Without 3D planning, a useAsGiddefault element in the dimensioning rules decides alone:
        // the inverter is suitable only when that value is false, and the MPP, transformer, phase
        // and power checks are skipped.
        if (inv.DimensioningRules != null)
        {
          var rules = XElement.Parse(Encoding.UTF8.GetString(inv.DimensioningRules));
          if (rules.Element("useAsGiddefault") != null)
          {
            return !rules.Element("useAsGiddefault").Value.ToBool();
          }
        }
      }
      // An inverter needs at least one MPP input per module area; with fewer, the generators
      // cannot each get their own tracker.
      if (inv.InvMPP.Count < list.Count)
        return false;
      if (list.TrafoWRNecessary)
      {
        if (!inv.WithTransformer.ToBool())
          return false;
      }

      if (programData.IsEinPhasig)
      {
        if (inv.NumberOfPhases.Value > 1)
          return false;
      }
      if (programData.IsZweiPhasig)
      {
        if (inv.NumberOfPhases.Value > 2)
          return false;
      }
      // With more than one module area, the power and country-specific checks are skipped and the
      // inverter is accepted.
      if (list.Count > 1)
        return true;
      double? testWert = inv.DC_PowerRating;
      // Example: a generator output of 4 gives a limit of 12, so an inverter with a DC rating of
      // 13 is dropped. A null DC rating compares as false and is never dropped here.
      double grenzWert = 3 * list.Generatorleistung;
      bool result = true;
      // The power result is only recorded, not returned, so the SMA voltage check below still
      // runs.
      if (testWert > grenzWert)
      {
        result = false;
      }
      // special filter for SMA devices with country specifications
      if (PV.Main.ProgramConfiguration.FeatureSettings.Inst.WithInverterFilterSMA)
      {
        // Only exact grid voltages of 230.0 and 120.0 exclude the matching company; any other
        // voltage leaves the power result unchanged.
        var voltage = programData.NetzSpannung.Value;
        if (voltage.Equals(230.0) && inv.Company.ID == new Guid(DBQuareTixDefaults.SMA230ACID))
            return false;
        if (voltage.Equals(120.0) && inv.Company.ID == new Guid(DBQuareTixDefaults.SMA120ac))
          return false;
      }
      return result;
    }
  }
}
