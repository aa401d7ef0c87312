using System;
using System.Data.Objects;
using System.Data.EntityClient;
using System.Xml.Serialization;

namespace QuareTix.PV.Contracts.Model
{
    public partial class ConsumptionDbContext : ObjectContext
    {
        public ImportedConsumption NewImportedConsumption()
        {
            var imp = new ImportedConsumption();
            imp.Name = Resource.RS_Neues_Lastprofil;
            imp.ID = Guid.NewGuid();
            imp.Intervall = 1;
            imp.IsUserDefined = true;
            imp.NumberOfDays = 365;
            imp.CreatedAt = DateTime.Now;
            imp.UpdatedAt = DateTime.Now;
            imp.CreatedBy = Environment.UserName;
            imp.UpdatedBy = Environment.UserName;

            return imp;
        }
        #region ObjectSet Properties

        public IObjectSet<ImportedConsumption> ImportedConsumptions
        {
            get
            {
                if ((_ImportedConsumptions == null))
                {
                    _ImportedConsumptions = base.CreateObjectSet<ImportedConsumption>("ImportedConsumptions");
                }
                return _ImportedConsumptions;
            }
        }
        private IObjectSet<ImportedConsumption> _ImportedConsumptions;

        #endregion

        public void AddToImportedConsumptions(ImportedConsumption importedConsumption)
        {
            base.AddObject("ImportedConsumptions", importedConsumption);
        }
    }

}
