/*
 * Holds the state and dialog logic shared by product edit presenters. The constructor creates the
 * dialog view model and stores the view, the product service and the read-only flag. Loading
 * dbBasicDataViewModel is left to a subclass's Intialize override, and the certificate and company
 * handlers below all depend on it. The certificate handlers move one entry at a time between the
 * available and selected collections. OnNewCompany opens a list editor over every company, writes
 * its deletions, additions and renames back in one commit, and then reloads the company choices.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.DB
{
    public class DBProductEditPresenter
    {
        protected QuareTix.PV.Calculation.ProductService productService { get; set; }
        protected IDbEditView<DBBasicDataViewModel> iBasicDataEdit { get; set; }
        protected DBBasicDataViewModel dbBasicDataViewModel { get; set; }
        protected IDbEditView<DBProductEditViewModel> iDBProductEditView { get; set; }
        protected IDbViewLoader iDBViewLoader { get; set; }
        protected Guid selProductID { get; set; }
        protected DBProductEditViewModel dbProductEditViewModel { get; set; }
        /// <summary>
        /// Subclasses OR this into each view model's ReadOnly, so it can only add restrictions.
        /// </summary>
        protected bool readOnly { get; set; }

        /// <param name="iDBProductEditView"></param>
        /// <param name="productService"></param>
        /// <param name="readOnly"></param>
        public DBProductEditPresenter(IDbEditView<DBProductEditViewModel> iDBProductEditView, QuareTix.PV.Calculation.ProductService productService, Boolean readOnly)
        {
            this.iDBProductEditView = iDBProductEditView;
            this.dbProductEditViewModel = new DBProductEditViewModel();
            this.readOnly = readOnly;
            this.productService = productService;
        }

        /// <param name="sender"></param>
        /// <param name="args"></param>
        public void AddCertification(object sender, object args)
        {
            // args is parsed through its string form, so either a Guid or its text works. Any
            // other text throws FormatException, and a null args throws on ToString.
            Guid id = new Guid(args.ToString());
            // If the certificate is already selected, nothing moves, and the Add below never gets
            // a duplicate key.
            if (this.dbBasicDataViewModel.SelectedCertificates.ContainsKey(id) == true)
            {
                return;
            }
            String Caption = this.dbBasicDataViewModel.AvailableCertificates.FirstOrDefault(K => K.Key.Equals(id)).Value;
            this.dbBasicDataViewModel.SelectedCertificates.Add(id, Caption);
            this.dbBasicDataViewModel.AvailableCertificates.Remove(id);
        }
        /// <param name="sender"></param>
        /// <param name="args"></param>
        public void RemoveCertification(object sender, object args)
        {
            Guid id = new Guid(args.ToString());
            if (this.dbBasicDataViewModel.SelectedCertificates.ContainsKey(id) == false)
            {
                return;
            }
            // The pair is read before it is removed so that its caption can go back to the
            // available collection.
            var entry = this.dbBasicDataViewModel.SelectedCertificates.FirstOrDefault(kvp => kvp.Key.Equals(id));
            this.dbBasicDataViewModel.AvailableCertificates.Add(entry.Key, entry.Value);
            this.dbBasicDataViewModel.SelectedCertificates.Remove(id);
        }
        /// <summary>
        /// Empty here. A subclass builds its view models in the override, and the handlers need it
        /// to have run first.
        /// </summary>
        public virtual void Intialize()
        {
        }
        protected void OnNewCompany()
        {
            // SelectedId starts at the current company, and its value after the dialog becomes the
            // new CompanyID.
            DbListEditViewModel viewModel = new DbListEditViewModel();
            viewModel.SelectedId = this.dbBasicDataViewModel.CompanyID;
            viewModel.Text = Resources.RS_Unternehmen;
            // Alle Einträge in das ViewModel
            IRepository<Company> repository = QuareTix.PV.IoC.IoCFactory.Resolve<IRepository<Company>>();
            // The list is ordered by name so the edit dialog shows companies alphabetically; this
            // list also serves as the lookup for existing entities below, so it is read through
            // the repository whose context commits the changes.
            List<Company> companies = repository.GetAll().OrderBy(a => a.Name).ToList();
            foreach (var item in companies)
            {
                // Companies with IsUserDefined false are read-only in the dialog, and only
                // companies without products may be deleted.
                viewModel.Items.Add(
                    new DbListEditViewModelItem
                    {
                        Id = item.ID,
                        IsReadOnly = (item.IsUserDefined.Value == false),
                        CanDelete = (item.Products.Count == 0),
                        Name = item.Name
                    });
            }

            // Cleared before the dialog and refilled from the repository after the commit, so it
            // ends up matching the stored companies.
            this.dbBasicDataViewModel.AvailableCompanies.Clear();
            this.iDBViewLoader.EditListsElements(viewModel);
            // Companies no longer in the edited list were deleted in the dialog, which allows it
            // only for those without products.
            foreach (Company company in companies)
            {
                if (viewModel.Items.FirstOrDefault(c => c.Id.Equals(company.ID)) == null)
                {
                    repository.Remove(company);
                }
            }
            // Änderungen aus dem ViewModel in die Datenbank bringen.
            foreach (var item in viewModel.Items)
            {
                // Each edited item is matched by Id against the list read before the dialog. An
                // unknown Id gets a new user-defined entity. A known one is touched only when its
                // name changed, so unchanged rows keep their update stamps. For example, before:
                // A, B, C; after: A renamed Alpha, C and a new D. B is removed above, A gets its
                // new name and stamp, D is added, and C stays as it is.
                Company entity = companies.FirstOrDefault(c => c.ID.Equals(item.Id));
                if (entity == null)
                {
                    entity = new Company
                    {
                        ID = item.Id,
                        IsUserDefined = true,
                        UpdatedAt = DateTime.Now,
                        UpdatedBy = Environment.UserName,
                        Name = item.Name,
                        CreatedAt = DateTime.Now,
                        CreatedBy = Environment.UserName,
                    };
                    repository.Add(entity);
                }
                else
                {
                    if (!entity.Name.Equals(item.Name))
                    {
                        entity.Name = item.Name;
                        entity.UpdatedAt = DateTime.Now;
                        entity.UpdatedBy = Environment.UserName;
                    }
                }
            }
            // This one commit covers the removals, additions and renames together.
            repository.StoreContext.Commit();
            // bestehende Liste laden.
            foreach (Company company in repository.GetAll().OrderBy(a => a.Name))
            {
                Company entity = company;
                this.dbBasicDataViewModel.AvailableCompanies.Add(new KeyValuePair<Guid, string>(entity.ID, entity.Name));
            }
            // Set after the reload, so the choice list already holds the committed companies.
            this.dbBasicDataViewModel.CompanyID = viewModel.SelectedId;
        }
    }
}
