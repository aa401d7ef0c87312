/*
 * Connects a production-tariff form to its view model. The constructor only stores the form, the
 * view model, a read-only flag and a translated country list. Intialize builds a tariff-edit view
 * model with country and state lookups, attaches both view models to the form, copies the flag
 * into the view model, and only then asks the form to initialize itself.
 */
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.Common.BinFiles;
using QuareTix.Simulation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using QuareTix.PV.Main;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;
using QuareTix.PV.IoC;

namespace QuareTix.PV.Main.DB
{
    public class ProductionTariffPresenter
    {
        /// <summary>
        /// Source for the country lookup built in Intialize. It is keyed by ID, so a duplicate ID
        /// makes ToDictionary throw.
        /// </summary>
        protected List<ICountry> translatedCountryList;

        FormProductionTariff View { get; }

        /// <summary>
        /// Flag to indicate wheter the person has the right to write or read or only to read
        /// </summary>
        bool Permission { get; }

        /// <summary>
        /// ViewModel for ProductionTariffView
        /// </summary>
        ProductionTariffViewModel ViewModel { get; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ProductionTariffPresenter(FormProductionTariff view, ProductionTariffViewModel viewModel, bool readOnly, List<ICountry> translatedCountryList)
        {
            View = view;
            ViewModel = viewModel;
            // Despite the property name, this holds the readOnly argument, and Intialize passes it
            // on unchanged as IsReadOnly.
            Permission = readOnly;
            this.translatedCountryList = translatedCountryList;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Intialize()
        {
            DbBasicTarifEditViewModel basicTarifEditViewModel = new DbBasicTarifEditViewModel();
            basicTarifEditViewModel.CountryDict = translatedCountryList.ToDictionary(a => a.ID, a => a.Name);
            // States come from the IoC container and are sorted by name before the ID-to-name
            // dictionary is built. A duplicate state ID throws here.
            basicTarifEditViewModel.StateDict = IoCFactory.Resolve<IRepository<State>>().GetAll().OrderBy(a => a.Name)
                .ToDictionary(a => a.ID, a => a.Name);

            View.BasicTarifEditViewModel = basicTarifEditViewModel;
            View.ViewModel = ViewModel;
            // This is set after the view model is attached, so the flag lands on the same object
            // the form holds.
            View.ViewModel.IsReadOnly = Permission;
            // Runs last so the form sees both view models and the read-only flag when it
            // initializes.
            View.Initialize();
        }
    }
}
