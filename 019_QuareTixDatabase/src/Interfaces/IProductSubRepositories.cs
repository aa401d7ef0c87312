/*
 * Declares what the air collector, boiler, collector, heat pump and system template repositories
 * add on top of IProductRepository, which all five interfaces extend. The first three look up
 * lookup entities by name or number. The heat pump interface deletes the operating limits and test
 * points of one heat pump. The system template interface pairs filter setters that return a
 * SystemTemplateRepository, so calls can be chained, with many template queries by company, ID,
 * name or tag.
 */
using System.Collections;
using System.Collections.Generic;
using QuareTix.Database.Model.AirCollector;
using QuareTix.Database.Model.Boiler;
using QuareTix.Database.Model.Collector;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Model.Heatpump;
using QuareTix.Database.Repositories;

namespace QuareTix.Database.Interfaces
{
    /// <summary>Air collector repository as the COM facade uses it.</summary>
    public interface IAirCollectorRepository : IProductRepository
    {
        Luftkollektorart GetAircollectorType(string aircollectorTypeName);
    }

    /// <summary>Boiler repository as the COM facade uses it.</summary>
    public interface IBoilerRepository : IProductRepository
    {
        /// <summary>
        /// Lists all backup heating types, and GetBackupHeat picks a single entry by its name.
        /// </summary>
        IList<Nachheizungstyp> GetAllBackupHeatElements();
        Nachheizungstyp GetBackupHeat(string backupHeat);
        /// <summary>
        /// Unlike the other lookups, this one takes a numeric modulation type rather than a name.
        /// </summary>
        Modulierungsart GetBurnerModulation(int modulationType);
    }

    /// <summary>Collector repository as the COM facade uses it.</summary>
    public interface ICollectorRepository : IProductRepository
    {
        IList<Bezugsflaechenart> GetAllReferenceAreaElements();
        Bezugsflaechenart GetReferenceArea(string referenceAreaName);
        /// <summary>
        /// This is a settable flag on the repository, so its value is state shared by all calls
        /// made through one instance.
        /// </summary>
        bool Drainback { get; set; }
    }

    /// <summary>Heat pump repository as the COM facade uses it.</summary>
    public interface IHeatpumpRepository : IProductRepository
    {
        /// <summary>
        /// Each delete takes the owning heat pump as well as the item to remove.
        /// </summary>
        void DeleteEinsatzgrenze(Waermepumpe waermepumpe, Einsatzgrenze einsatzgrenze);
        void DeleteAllEinsatzgrenzen(Waermepumpe waermepumpe);
        void DeletePruefpunkt(Waermepumpe waermepumpe, Pruefpunkt pruefpunkt);
        void DeleteAllPruefpunkte(Waermepumpe waermepumpe);
    }

    /// <summary>System template repository as the COM facade uses it.</summary>
    public interface ISystemTemplateRepository : IProductRepository
    {
        void InitFilterFlags();
        /// <summary>
        /// The setters return the concrete SystemTemplateRepository rather than this interface, so
        /// a chain of setters keeps the class's members available.
        /// </summary>
        SystemTemplateRepository SetFilterIsBundle(bool value);
        SystemTemplateRepository SetFilterIsHeatpumpSystem(bool value);
        SystemTemplateRepository SetFilterIsLargeScaleSystem(bool value);
        SystemTemplateRepository SetFilterHasCombinationTank(bool value);
        SystemTemplateRepository SetFilterHasSolarcooling(bool value);
        SystemTemplateRepository SetFilterIsSolarairSystem(bool value);
        SystemTemplateRepository SetFilterHasBuffertank(bool value);
        SystemTemplateRepository SetFilterIsDistrictheatingSytem(bool value);
        SystemTemplateRepository SetFilterHasProcessheating(bool value);
        SystemTemplateRepository SetFilterHasSwimmingpool(bool value);
        SystemTemplateRepository SetFilterHasHotwater(bool value);
        SystemTemplateRepository SetFilterHasSpaceheating(bool value);
        IList<SystemTemplate> GetSystemTemplates();
        IList<SystemTemplate> GetSystemTemplatesForCompany(string companyName);
        /// <summary>
        /// This takes a non-generic ArrayList, so the compiler does not check the element type;
        /// GetSystemTemplatesByIDs does the same for IDs.
        /// </summary>
        IList<SystemTemplate> GetSystemTemplatesByCompanyNames(ArrayList companyNames);
        IList<SystemTemplate> GetDomesticHotWaterTemplates();
        IList<SystemTemplate> GetSpaceHeatingTemplates();
        IList<SystemTemplate> GetSwimmingPoolTemplates();
        IList<SystemTemplate> GetSystemTemplatesByIDs(ArrayList templateIDs);
        /// <summary>
        /// This overload takes a Guid, while GetSystemTemplatesForCompany selects by company name.
        /// </summary>
        IList<SystemTemplate> GetSystemTemplatesByCompanyID(System.Guid companyID);
        SystemTemplate GetSystemTemplateByID(System.Guid templateID);
        SystemTemplate GetSystemTemplateByNameAndCompanyID(string templateName, System.Guid companyID);
        SystemTemplate GetSystemTemplateByNameAndCompanyName(string templateName, string companyName);
        SystemTemplate GetFirstSystemTemplateByName(string templateName);
        SystemTemplate GetFirstSystemTemplateByNameAndCompanyName(string templateName, string companyName);
        SystemTemplate GetFirstSystemTemplateByNameTSOL5_0AndCompanyName(string templateNameTSOL5_0, string companyName);
        bool IsSystemTemplateUniqueByNameAndCompanyName(string templateName, string companyName);
        bool DataAllgClassnameExists(string templateTag);
        bool AllDataAllgClassnamesExist(List<string> templateTags);
    }
}
