using System;
using System.Collections;
using System.Linq;
using System.Runtime.InteropServices;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Common;

namespace QuareTix.Database
{
    /// <summary>
    /// System template facade. The filter setters change state held in the shared repository and
    /// return this, so COM clients can chain several setters before running a query.
    /// </summary>
    [ComVisible(true)]
    public class SystemTemplateRepositoryCOM : ProductRepositoryCOM
    {
        private readonly ISystemTemplateRepository _repository;

        /// <summary>
        /// Constructor
        /// </summary>
        public SystemTemplateRepositoryCOM(ISystemTemplateRepository repository) : base(repository)
        {
            _repository = repository;
        }

        /// <summary>
        /// Setzt alle Filterflags auf null zurück.
        /// </summary>
        public void InitFilterFlags()
        {
            // Call this before setting new filters so that flags from an earlier query do not
            // carry over.
            _repository.InitFilterFlags();
        }

        /// <summary>
        /// Setzt das Bundle-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterIsBundle(bool value)
        {
            // The flag stays set on the repository until InitFilterFlags resets it, so it also
            // affects later template queries.
            _repository.SetFilterIsBundle(value);
            return this;
        }

        /// <summary>
        /// Setzt das Heatpumpsystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterIsHeatpumpSystem(bool value)
        {
            _repository.SetFilterIsHeatpumpSystem(value);
            return this;
        }

        /// <summary>
        /// Setzt das Largescalesystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterIsLargeScaleSystem(bool value)
        {
            _repository.SetFilterIsLargeScaleSystem(value);
            return this;
        }

        /// <summary>
        /// Setzt das Kombispeicher-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasCombinationTank(bool value)
        {
            _repository.SetFilterHasCombinationTank(value);
            return this;
        }
        
        /// <summary>
        /// Setzt das Solarkühlung-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasSolarcooling(bool value)
        {
            _repository.SetFilterHasSolarcooling(value);
            return this;
        }

        /// <summary>
        /// Setzt das Luftkollektorsystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterIsSolarairSystem(bool value)
        {
            _repository.SetFilterIsSolarairSystem(value);
            return this;
        }

        /// <summary>
        /// Setzt das Speicher-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasBuffertank(bool value)
        {
            _repository.SetFilterHasBuffertank(value);
            return this;
        }

        /// <summary>
        /// Setzt das Fernwarmedsystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterIsDistrictheatingSytem(bool value)
        {
            _repository.SetFilterIsDistrictheatingSytem(value);
            return this;
        }

        /// <summary>
        /// Setzt das Prozessheizung-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasProcessheating(bool value)
        {
            _repository.SetFilterHasProcessheating(value);
            return this;
        }

        /// <summary>
        /// Setzt das Schwimmbadsystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasSwimmingpool(bool value)
        {
            _repository.SetFilterHasSwimmingpool(value);
            return this;
        }
        
        /// <summary>
        /// Setzt das Warmwassersystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasHotwater(bool value)
        {
            _repository.SetFilterHasHotwater(value);
            return this;
        }

        /// <summary>
        /// Setzt das Heizsystem-Attribut der TemplatesCriteria.
        /// </summary>
        public SystemTemplateRepositoryCOM SetFilterHasSpaceheating(bool value)
        {
            _repository.SetFilterHasSpaceheating(value);
            return this;
        }


        /// <summary>
        /// Gibt die Liste der Vorlagen zurück.
        /// </summary>
        public ArrayList GetSystemTemplates()
        {
            // The result depends on whichever filter flags are set at the moment of the call.
            return new ArrayList(_repository.GetSystemTemplates().ToArray());
        }

        /// <summary>
        /// Returns the list of system templates of the companie with the given name.
        /// </summary>
        public ArrayList GetSystemTemplatesForCompany(string companyName)
        {
            return new ArrayList(_repository.GetSystemTemplatesForCompany(companyName).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Vorlagen für die angegebenen Firmennamen zurück.
        /// </summary>
        public ArrayList GetSystemTemplatesByCompanyNames(ArrayList companyNames)
        {
            return new ArrayList(_repository.GetSystemTemplatesByCompanyNames(companyNames).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Vorlagen für Warmwasser zurück.
        /// </summary>
        public ArrayList GetDomesticHotWaterTemplates()
        {
            return new ArrayList(_repository.GetDomesticHotWaterTemplates().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Vorlagen für Zentralheizung zurück.
        /// </summary>
        public ArrayList GetSpaceHeatingTemplates()
        {
            return new ArrayList(_repository.GetSpaceHeatingTemplates().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Vorlagen für Schwimmbad zurück.
        /// </summary>
        public ArrayList GetSwimmingPoolTemplates()
        {
            return new ArrayList(_repository.GetSwimmingPoolTemplates().ToArray());
        }

        public ArrayList GetSystemTemplatesByIDs(ArrayList templateIDs)
        {
            // The ID list is passed through unchanged, so no Guid parsing happens here, unlike the
            // single-ID methods.
            return new ArrayList(_repository.GetSystemTemplatesByIDs(templateIDs).ToArray());
        }
        public SystemTemplate GetSystemTemplateByID(string templateID)
        {
            // A malformed ID throws FormatException before the repository is reached.
            return _repository.GetSystemTemplateByID(new Guid(templateID));
        }

        public ArrayList GetSystemTemplatesByCompanyID(string companyID)
        {
            return new ArrayList(_repository.GetSystemTemplatesByCompanyID(new Guid(companyID)).ToArray());
        }

        public SystemTemplate GetSystemTemplateByNameAndCompanyID(string name, string companyID)
        {
            return _repository.GetSystemTemplateByNameAndCompanyID(name, new Guid(companyID));
        }

        public SystemTemplate GetSystemTemplateByNameAndCompanyName(string name, string companyName)
        {
            return _repository.GetSystemTemplateByNameAndCompanyName(name, companyName);
        }

        public SystemTemplate GetFirstSystemTemplateByName(string templateName)
        {
            return _repository.GetFirstSystemTemplateByName(templateName);
        }

        public SystemTemplate GetFirstSystemTemplateByNameAndCompanyName(string templateName, string companyName)
        {
            return _repository.GetFirstSystemTemplateByNameAndCompanyName(templateName, companyName);
        }

        public SystemTemplate GetFirstSystemTemplateByNameTSOL5_0AndCompanyName(string templateName, string companyName)
        {
            return _repository.GetFirstSystemTemplateByNameTSOL5_0AndCompanyName(templateName, companyName);
        }

        public bool IsSystemTemplateUniqueByNameAndCompanyName(string templateName, string companyName)
        {
            return _repository.IsSystemTemplateUniqueByNameAndCompanyName(templateName, companyName);
        }

        #region for internal use only

        public bool DataAllgClassnameExists(string templateTag)
        {
            return _repository.DataAllgClassnameExists(templateTag);
        }

        public bool AllDataAllgClassnamesExist(ArrayList templateTags)
        {
            // The query cast throws InvalidCastException if any element is not a string; a null
            // list throws ArgumentNullException.
            return _repository.AllDataAllgClassnamesExist((from string t in templateTags select t).ToList());
        }

        #endregion
    }
}
