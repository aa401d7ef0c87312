/*
 * Sets up a product repository for battery entities by adding six battery navigation property
 * names to the inherited IncludesDictionary.
 */
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;
using System.Data.SqlServerCe;
using System.Data.Entity;

namespace QuareTix.PV.DB
{
  public class BatterieRepository : ProductRepository
  {
    #region CTOR
    public BatterieRepository(IMainModuleContext context)
        : base(context)
    {
      // Each name is taken from a lambda through RefName, so renaming a property in the model is
      // caught at compile time instead of surfacing as a bad string.
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatteryApplications));
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatteryNorms));
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatteryConstructions));
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatteryTypes));
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatteryFenceConstructions));
      IncludesDictionary.Add(RefName<Products_PVBattery>(t => t.BatterieCapacityCurrentPoints));
    }
    #endregion
  }
}
