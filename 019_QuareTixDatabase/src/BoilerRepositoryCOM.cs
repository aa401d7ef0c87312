/*
 * Exposes boiler lookups to COM callers by passing each call on to a boiler repository. The
 * product and company operations come from the base wrapper.
 */
using System.Collections;
using System.Linq;
using System.Runtime.InteropServices;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Boiler;

namespace QuareTix.Database
{
    [ComVisible(true)]
    public class BoilerRepositoryCOM : ProductRepositoryCOM
    {
        /// <summary>
        /// This is the same instance the base constructor receives, kept with its boiler type so
        /// the boiler-only queries can be called.
        /// </summary>
        private readonly IBoilerRepository _repository;

        public BoilerRepositoryCOM(IBoilerRepository repository) : base(repository)
        {
            _repository = repository;
        }

        public ArrayList GetAllBackupHeatElements()
        {
            // Copies the results into an ArrayList for COM callers.
            return new ArrayList(_repository.GetAllBackupHeatElements().ToArray());
        }

        public Nachheizungstyp GetBackupHeat(string backupHeat)
        {
            return _repository.GetBackupHeat(backupHeat);
        }

        public Modulierungsart GetBurnerModulation(int modulationType)
        {
            return _repository.GetBurnerModulation(modulationType);
        }
    }
}
