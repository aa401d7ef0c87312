/*
 * Drives the demand tariff edit dialog. The constructor stores the view model, view, loader and
 * translated countries, then Initialize fills the lookup dictionaries and wires the utility
 * company command before initializing the view. When that command runs, utility companies are
 * loaded into a generic list editor shown through the view loader. Afterwards the database is
 * brought in line with the edited list by removing, adding and renaming rows, and the view model's
 * selected utility and utility dictionary are refreshed from the stored data.
 */
namespace QuareTix.PV.Main.DB
{
    using System;
    using System.Collections.Generic;
    using System.Data.Objects;
    using System.Linq;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.DB;
    using QuareTix.PV.IoC;
    using QuareTix.PV.Main.Properties;
    using QuareTix.PV.ViewModels;

    /// <summary>
    /// Presenter for the demand tariff edit dialog.
    /// </summary>
    public class DbDemandTariffEditPresenter
    {
        /// <summary>
        /// The view model.
        /// </summary>
        protected DbDemandTarifEditViewModel dbDemandTarifEditViewModel;

        /// <summary>
        /// The DB view loader.
        /// </summary>
        protected IDbViewLoader dbViewLoader;

        /// <summary>
        /// The translated country list.
        /// </summary>
        protected List<ICountry> translatedCountryList;

        /// <summary>
        /// True, if readonly mode should be activated.
        /// </summary>
        protected bool readOnly;

        /// <summary>
        /// The dialog view.
        /// </summary>
        protected IDbTarifEditView<DbDemandTarifEditViewModel> view;

        /// <summary>
        /// Initializes a new instance of the <see cref="DbDemandTariffEditPresenter"/> class.
        /// </summary>
        /// <param name="demandTariffViewModel">The demand tariff view model.</param>
        /// <param name="view">The view.</param>
        /// <param name="dbViewLoader">The database view loader.</param>
        /// <param name="readOnly">
        /// True, if readonly mode should be activated.
        /// </param>
        /// <param name="translatedCountryList">
        /// The translated country list.
        /// </param>
        public DbDemandTariffEditPresenter(DbDemandTarifEditViewModel demandTariffViewModel, IDbTarifEditView<DbDemandTarifEditViewModel> view, IDbViewLoader dbViewLoader, bool readOnly, List<ICountry> translatedCountryList)
        {
            this.dbViewLoader = dbViewLoader;
            dbDemandTarifEditViewModel = demandTariffViewModel;
            this.view = view;
            view.ViewModel = demandTariffViewModel;
            this.readOnly = readOnly;
            this.translatedCountryList = translatedCountryList;

            // Runs last because Initialize reads translatedCountryList and the view fields set
            // above.
            Initialize();
        }

        #region utilitiyCompanies

        /// <summary>
        /// Edits the utilities.
        /// </summary>
        protected void EditUtilities()
        {
            DbListEditViewModel vm = new DbListEditViewModel();
            // Seeds the list editor with the current selection so it is kept unless the user
            // changes it in the editor.
            vm.SelectedId = dbDemandTarifEditViewModel.UtilityCompanyId;
            vm.Text = Resources.RS_Versorger;
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>())
            {
                var uRepo = new GenericRepository<UtilityCompany>(context);
                var cRepo = new GenericRepository<Country>(context);
                // This is the tariff's country, which is attached to any utility company created
                // below; it is null when no country matches CountryId.
                var country = cRepo.GetFilteredElements(c => c.ID.Equals(dbDemandTarifEditViewModel.CountryId)).FirstOrDefault();

                var filteredUcs = context.UtilityCompanies.Include(c => c.Tariffs).OrderBy(c => c.Name);
                foreach (var uc in filteredUcs)
                {
                    // Only user-defined companies are editable, and a company that still has
                    // tariffs cannot be deleted, so the removals below only concern companies
                    // without tariffs.
                    vm.Items.Add(new DbListEditViewModelItem() { Id = uc.ID, IsReadOnly = !uc.IsUserDefined.Value, CanDelete = uc.Tariffs.Count == 0, Name = uc.Name });
                }
                // The loader lets the user edit vm.Items and vm.SelectedId, and every step after
                // this line works from the edited list.
                dbViewLoader.EditListsElements(vm);

                var ucArray = filteredUcs.ToArray();
                for (int i = 0; i < ucArray.Length; i++)
                {
                    var uc = ucArray[i];
                    // A stored company whose ID is missing from the edited list was deleted by the
                    // user. For example, stored IDs {1,2} with edited IDs {1,3} removes company 2.
                    if (vm.Items.FirstOrDefault(c => c.Id.Equals(uc.ID)) == null)
                    {
                        uRepo.Remove(uc);
                    }
                }

                foreach (DbListEditViewModelItem item in vm.Items)
                {
                    UtilityCompany utility = filteredUcs.FirstOrDefault(uc => uc.ID.Equals(item.Id));
                    // An item with no stored company is new, like ID 3 in the example above, so it
                    // is inserted as user-defined and stamped with the current user and time.
                    if (utility == null)
                    {
                        UtilityCompany uc = new UtilityCompany() { ID = item.Id, IsUserDefined = true, UpdatedAt = DateTime.Now, UpdatedBy = Environment.UserName, Name = item.Name, IsAvailable = true, CreatedAt = DateTime.Now, CreatedBy = Environment.UserName, Country = country };
                        uRepo.Add(uc);
                    }
                    else
                    {
                        // The audit fields change only when the name really differs.
                        if (!utility.Name.Equals(item.Name))
                        {
                            utility.Name = item.Name;
                            utility.UpdatedAt = DateTime.Now;
                            utility.UpdatedBy = Environment.UserName;
                        }
                    }

                    // A commit runs after each item, so pending removals are saved together with
                    // the first item's changes.
                    uRepo.StoreContext.Commit();
                }

                dbDemandTarifEditViewModel.UtilityCompanyId = vm.SelectedId;

                // The dictionary is rebuilt from the repository so the dialog's dropdown reflects
                // additions, renames and removals.
                dbDemandTarifEditViewModel.UtilityCompanyDict = uRepo.GetAll().OrderBy(a => a.Name).ToDictionary(a => a.ID, a => a.Name);
            }
        }

        #endregion utilitiyCompanies

        #region other

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        protected void Initialize()
        {
            DbBasicTarifEditViewModel basicVM = new DbBasicTarifEditViewModel();
            // Country names come from the caller's translated list, so the dropdown shows
            // translated names keyed by country ID.
            basicVM.CountryDict = translatedCountryList.ToDictionary(a => a.ID, a => a.Name);
            basicVM.StateDict = IoCFactory.Resolve<IRepository<State>>().GetAll().OrderBy(a => a.Name).ToDictionary(a => a.ID, a => a.Name);

            // It is sorted by name like the state lookup and keyed by company ID.
            dbDemandTarifEditViewModel.UtilityCompanyDict = IoCFactory.Resolve<IRepository<UtilityCompany>>().GetAll().OrderBy(a => a.Name).ToDictionary(a => a.ID, a => a.Name);
            view.ViewModel = dbDemandTarifEditViewModel;
            view.BasicTarifEditViewModel = basicVM;

            // The view's edit action runs EditUtilities through this command.
            dbDemandTarifEditViewModel.OnEditUtilityCompany = new DelegateCommand(EditUtilities, null);

            view.Initialize();
        }

        #endregion other
    }
}
