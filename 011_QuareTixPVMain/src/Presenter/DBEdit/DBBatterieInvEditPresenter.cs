using System;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Presenter.DBEdit
{
    /// <summary>
    /// This is a presenter for edit a battery inverter database element.
    /// </summary>
    internal class DBBatterieInvEditPresenter : DBProductEditPresenter
    {
        /// <summary>
        /// The view of the edit ui part for edit a batterie inverter.
        /// </summary>
        protected IDbEditView<DBBatterieInvViewModel> iBatterieInvEdit { get; set; }

        /// <summary>
        /// The service to load and save a battery inverter.
        /// </summary>
        private BatterieInvService batterieInvService { get; set; }
        
        #region  constructor
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="iDBProductEditView">The view of the main ui part.</param>
        /// <param name="dbEditView">The view of the edit ui part for edit a batterie inverter.</param>
        /// <param name="iBasicDataEdit">The view of the edit ui part for edit the batterie inverters basic data.</param>
        /// <param name="inverterService">The service to load and save a battery inverter.</param>
        /// <param name="dbViewLoader">The loader for database views.</param>
        /// <param name="productId">The id of the element for edit.</param>
        /// <param name="isReadOnly">True if it's readonly for the edit.</param>
        public DBBatterieInvEditPresenter(IDbEditView<DBProductEditViewModel> iDBProductEditView, IDbEditView<DBBatterieInvViewModel> dbEditView,
                                          IDbEditView<DBBasicDataViewModel> iBasicDataEdit, BatterieInvService inverterService,
                                          IDbViewLoader dbViewLoader, Guid productId, bool isReadOnly) 
            :base(iDBProductEditView, inverterService, isReadOnly)
        {
            this.iBatterieInvEdit = dbEditView;
            batterieInvService = inverterService;
            this.iBasicDataEdit = iBasicDataEdit;
            selProductID = productId;
            iDBViewLoader = dbViewLoader;
        }
        #endregion

        #region properties
        /// <summary>
        /// Get or set the viewmodel of the batterie inverter.
        /// </summary>
        public DBBatterieInvViewModel BatterieInvViewModel { get; set; }
        #endregion

        #region methods
        /// <summary>
        /// Intialize the presenter.
        /// </summary>
        public override void Intialize()
        {
            base.Intialize();

            // Needs selProductID, which the constructor sets, and must run before the tree and
            // commands are built because they read BatterieInvViewModel.
            BatterieInvViewModel = batterieInvService.GetBatterieInvViewModel(selProductID);
            // The entry stays read-only if the stored element is read-only or the presenter was
            // opened read-only; the flag can only be tightened here, never cleared.
            BatterieInvViewModel.ReadOnly = BatterieInvViewModel.ReadOnly || readOnly;

            

            // Child ids 0 to 5 are the page indices set as ActivePage when a node is chosen, so
            // their order and values must match the pages of the edit view.
            TreeViewItemViewModel inverterTVRoot = new TreeViewItemViewModel { Caption = Resources.RS_Batteriewechselrichter, Id = -1 };
            inverterTVRoot.Childs = new System.Collections.Generic.List<ITreeViewItemViewModel>();
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Basisdaten, Id = 0 });
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.DBBatterieInvPresenter_Intialize_Ausgangsgrößen, Id = 1 });
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.DBBatterieInvPresenter_Intialize_Eingangsgrößen, Id = 2 });
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.DBBatterieInvPresenter_Intialize_Batteriedaten, Id = 3 });
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.DBBatterieInvPresenter_Intialize_Wirkungsgrad_Leistungsaufnahme, Id = 4 });
            inverterTVRoot.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_EinsatzImInselnetz, Id = 5 });



            dbProductEditViewModel.ViewCaption = Resources.RS_Batteriewechselrichter;
            // OK stays enabled because IntialValuesOk always returns true.
            dbProductEditViewModel.OKCommand = new DelegateCommand(OK_ButtonClick, IntialValuesOk);
            // Binds the one-argument overload; the two-argument overload applies the same page
            // rule for event-style callers.
            dbProductEditViewModel.TreeViewSelectCommand = new DelegateCommand<object>(SelectedSideItemChanged);
            // The main view follows the same combined read-only rule as the inverter view model.
            dbProductEditViewModel.ReadOnly = BatterieInvViewModel.ReadOnly || readOnly;
            dbProductEditViewModel.iTreeViewItemViewModel = inverterTVRoot;

            // The view model is assigned before Initialize so the view finds caption, commands and
            // tree on setup.
            iDBProductEditView.ViewModel = dbProductEditViewModel;
            iDBProductEditView.Initialize();

            

            dbBasicDataViewModel = batterieInvService.GetDBBasicDataViewModel(selProductID);

            // Certification add and remove are handled by base-class methods through these
            // delegates.
            dbBasicDataViewModel.AddCertificationDelegate = AddCertification;
            dbBasicDataViewModel.RemoveCertificationDelegate = RemoveCertification;

            iBasicDataEdit.ViewModel = dbBasicDataViewModel;
            iBatterieInvEdit.ViewModel = BatterieInvViewModel;

            // Both edit views receive their view models first and are initialized only afterwards.
            iBatterieInvEdit.Initialize();
            iBasicDataEdit.Initialize();
            
        }

        /// <summary>
        /// This method is invoked when the user selects a side in the sidebar.
        /// </summary>
        /// <param name="sender">The sender of the invocation.</param>
        /// <param name="args">The arguments.</param>
        public void SelectedSideItemChanged(object sender, object args)
        {
            // The tree node id arrives boxed as object; the cast throws if a caller passes
            // anything other than an int.
            int id = (int)args;
            // The root node has id -1 and no page of its own, so choosing it shows the basic data
            // page (id 0).
            if (id == -1)
                id = 0;
            BatterieInvViewModel.ActivePage = id;
        }

        /// <summary>
        /// This method is invoked when the user selects a side in the sidebar.
        /// </summary>
        /// <param name="args">The arguments.</param>
        public void SelectedSideItemChanged(object args)
        {
            int id = (int)args;
            if (id == -1)
                id = 0;
            BatterieInvViewModel.ActivePage = id;
        }

        private void OK_ButtonClick()
        {
        }

        private bool IntialValuesOk()
        {
            return true;
        }

        #endregion
    }
}
