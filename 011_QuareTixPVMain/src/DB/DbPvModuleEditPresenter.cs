/*
 * Edits one PV module product record. Intialize loads the module and its basic data for the
 * selected product id, builds a six-page navigation tree, and binds view-model commands to the
 * calculation methods here. Each calculation method hands the shared dbPvModuleViewModel to the
 * service to work on. Intialize must run before any command fires, because the constructor only
 * stores dependencies and leaves dbPvModuleViewModel unset. Saving hands basic data and then
 * module data to the service before SaveAllChangesInContext, and the OK command is enabled only
 * while CanSave finds no validation errors.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.DB
{
    public class DbPvModuleEditPresenter : DBProductEditPresenter
    {
        public IDbEditView<DbPvModuleViewModel> dbEditView { get; set; }
        public DbPvModuleViewModel dbPvModuleViewModel { get; set; }
        /// <summary>
        /// The same instance also goes to the base constructor; it is kept here typed as
        /// PvModuleService so the module-specific calculation and save calls are available.
        /// </summary>
        public PvModuleService service { get; set; }

        public DbPvModuleEditPresenter(IDbEditView<DBProductEditViewModel> iDBProductEditView,
                                        IDbEditView<DbPvModuleViewModel> dbEditView,
                                        IDbEditView<DBBasicDataViewModel> iBasicDataEdit,
                                        PvModuleService service,
                                        IDbViewLoader iDBViewLoader,
                                        Guid selProductID,
                                        bool readOnly)
            : base(iDBProductEditView, service, readOnly)
        {
            this.dbEditView = dbEditView;
            this.service = service;
            // iBasicDataEdit and selProductID belong to the base presenter; they are only stored
            // here and are first read in Intialize.
            this.iBasicDataEdit = iBasicDataEdit;
            this.selProductID = selProductID;
            this.iDBViewLoader = iDBViewLoader;
        }

        public void CalculateBruttoArea()
        {
            service.CalculateBruttoArea(dbPvModuleViewModel);
        }

        public void CalculateEfficency()
        {
            service.CalculateEfficency(dbPvModuleViewModel);
        }

        /// <summary>
        /// Execute action of CalculateStandardPartLoadOperationCommand, which is enabled only while
        /// CanCalculateStandardPartLoadOperation passes; the part-load operation runs before the
        /// part-load values are calculated.
        /// </summary>
        public void CalculateStandardPartLoadOperation()
        {
            Dictionary<string, string> errorDictionary = new Dictionary<string, string>();
            service.CalculatePartLoadOperation(dbPvModuleViewModel, errorDictionary);
            service.CalculatePartLoadValues(dbPvModuleViewModel);
        }

        public void Is2DModelPossible()
        {
            service.Is2DModelPossible(dbPvModuleViewModel);
        }

        public void CalculateUodT()
        {
            service.CalculateUodT(dbPvModuleViewModel);
        }

        public void CalculatedIscdT()
        {
            service.CalculatedIscdT(dbPvModuleViewModel);
        }

        public void CalculatePartLoadValues()
        {
            service.CalculatePartLoadValues(dbPvModuleViewModel);
        }

        public bool CanCalculateStandardPartLoadOperation()
        {
            // A fresh dictionary is filled by validation on every query, so errors from earlier
            // checks never linger; no entries means the part-load inputs pass and the command is
            // enabled.
            Dictionary<string, string> errorDictionary = new Dictionary<string, string>();
            service.ValidatePartLoadValues(dbPvModuleViewModel, errorDictionary);
            return errorDictionary.Count == 0;
        }

        public override void Intialize()
        {
            base.Intialize();

            // Loaded before the tree and the basic data because later steps copy the read-only
            // state into it and attach its commands.
            dbPvModuleViewModel = service.GetPvModuleViewModelForId(selProductID);

            // The root carries Id -1; the children's Ids 0 to 5 are the page indexes that
            // OnTreeViewClick writes into ActivePage.
            TreeViewItemViewModel rootNode = new TreeViewItemViewModel();
            rootNode.Caption = Resources.RS_PVModul;
            rootNode.Id = -1;
            rootNode.Childs = new List<ITreeViewItemViewModel>();
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Basisdaten, Id = 0 });
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Elektrische_Daten, Id = 1 });
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_MechanischeGroessen, Id = 2 });
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Kennwerte_bei_STC, Id = 3 });
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Teillastkennwerte, Id = 4 });
            rootNode.Childs.Add(new TreeViewItemViewModel { Caption = Resources.RS_Weiteres, Id = 5 });

            dbProductEditViewModel.ViewCaption = Resources.RS_PVModul;
            dbProductEditViewModel.iTreeViewItemViewModel = rootNode;

            dbBasicDataViewModel = service.GetDBBasicDataViewModel(selProductID);
            // Read-only if either the stored record or the presenter's flag says so, e.g. an
            // editable record opened with readOnly true becomes read-only.
            dbBasicDataViewModel.ReadOnly = dbBasicDataViewModel.ReadOnly || readOnly;

            // The module pages take the basic-data result, so both views lock or unlock together.
            dbPvModuleViewModel.ReadOnly = dbBasicDataViewModel.ReadOnly;

            iBasicDataEdit.ViewModel = dbBasicDataViewModel;

            // CanSave is re-run whenever the command asks whether it can execute, which also
            // refreshes the error dictionary shown in the view.
            dbProductEditViewModel.OKCommand = new DelegateCommand(OnClickSave, CanSave);
            dbProductEditViewModel.TreeViewSelectCommand = new DelegateCommand<object>(OnTreeViewClick);

            dbProductEditViewModel.ReadOnly = dbProductEditViewModel.ReadOnly || readOnly;
            iDBProductEditView.ViewModel = dbProductEditViewModel;

            dbBasicDataViewModel.NewCompanyCommand = new DelegateCommand(OnNewCompany);
            dbBasicDataViewModel.AddCertificationDelegate = AddCertification;
            dbBasicDataViewModel.RemoveCertificationDelegate = RemoveCertification;


            dbPvModuleViewModel.CalculateStandardPartLoadOperationCommand = new DelegateCommand(CalculateStandardPartLoadOperation, CanCalculateStandardPartLoadOperation);
            dbPvModuleViewModel.CalculateBruttoAreaCommand = new DelegateCommand(CalculateBruttoArea);
            dbPvModuleViewModel.CalculateEfficiencyCommand = new DelegateCommand(CalculateEfficency);
            dbPvModuleViewModel.CalculatedIscdTCommand = new DelegateCommand(CalculatedIscdT);
            dbPvModuleViewModel.CalculateUodTCommand = new DelegateCommand(CalculateUodT);
            dbPvModuleViewModel.CalculatePartLoadValues = new DelegateCommand(CalculatePartLoadValues);
            dbPvModuleViewModel.Is2DModelPossibleCommand = new DelegateCommand(Is2DModelPossible);
            // Each view is initialized only after its view model and commands are assigned, so it
            // binds to the complete state.
            iDBProductEditView.Initialize();

            dbEditView.ViewModel = dbPvModuleViewModel;
            dbEditView.Initialize();
            iBasicDataEdit.Initialize();
        }

        public void OnTreeViewClick(object objField)
        {
            // The tree passes the node Id as a boxed int; the root (-1) has no page of its own, so
            // clicking it opens page 0, the basic data.
            int selectedId = (int)objField;
            if (selectedId == -1)
            {
                selectedId = 0;
            }
            dbPvModuleViewModel.ActivePage = selectedId;
        }

        private void OnClickSave()
        {
            // Both checks can fire, giving two notices; they only inform, and saving continues
            // either way.
            if (dbPvModuleViewModel.ChangedTeillastTo2D())
                MessageBox.Show(Resources.RS_TeillastverhaltenCheck2D,
                                Resources.RS_StandardTeillastverhalten);
            if (dbPvModuleViewModel.ChangedTeillastToPVSOL())
                MessageBox.Show(Resources.RS_TeillastverhaltenCheckPVSOL,
                                Resources.RS_StandardTeillastverhalten);

            // Basic data is handed over first, then module data, and SaveAllChangesInContext is
            // called only after both.
            service.SaveDbBasicDataViewModel(dbBasicDataViewModel);
            service.SaveViewModel(dbPvModuleViewModel);
            service.SaveAllChangesInContext();
        }

        private bool CanSave()
        {
            // The result is stored on dbProductEditViewModel so the view can list each error while
            // the OK command stays disabled.
            dbProductEditViewModel.ErrorDictionary = service.ValidatePvModuleViewModel(dbPvModuleViewModel);
            return dbProductEditViewModel.ErrorDictionary.Count == 0;
        }
    }
}
