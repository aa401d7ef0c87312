/*
 * Drives the battery edit dialog by loading a battery view model and its basic-data view model
 * from BatterieService and binding each to its own view. It also builds the page tree and wires
 * the commands that call back into the service. Intialize must run before any handler, because
 * every handler works on the view model that it loads. The constructor only stores dependencies,
 * and some of them live in inherited members of DBProductEditPresenter. Saving writes both view
 * models back through the service and then commits them in one call.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.DB
{
    public class DBBatterieEditPresenter : DBProductEditPresenter
    {
        IDbEditView<DBBatterieViewModel> dbEditViewField;

        /// <summary>
        /// Battery-specific edit view; Intialize gives it dbBatterieViewModel and initializes it
        /// after the shared product view.
        /// </summary>
        protected IDbEditView<DBBatterieViewModel> dbEditView
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return dbEditViewField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { dbEditViewField = value; }
        }

        BatterieService batterieServiceField;
        DBBatterieViewModel dbBatterieViewModelField;

        /// <summary>
        /// Stores the views, service, product id and read-only flag without loading anything, so
        /// dbBatterieViewModel stays null until Intialize runs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DBBatterieEditPresenter
            (IDbEditView<DBProductEditViewModel> iDBProductEditView,
            IDbEditView<DBBatterieViewModel> dbEditView,
            IDbEditView<DBBasicDataViewModel> iBasicDataEdit,
            BatterieService batterieService,
            IDbViewLoader iDBViewLoader,
            Guid selProductID,
            bool readOnly
        )
            : base(iDBProductEditView, batterieService as ProductService, readOnly)
        {
            this.dbEditView = dbEditView;
            // The typed BatterieService reference is what the battery-only calls below go through;
            // base receives the same object cast to ProductService.
            this.batterieService = batterieService;
            this.iBasicDataEdit = iBasicDataEdit;
            this.selProductID = selProductID;
            this.iDBViewLoader = iDBViewLoader;

        }

        private QuareTix.PV.Calculation.BatterieService batterieService
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return batterieServiceField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { batterieServiceField = value; }
        }

        private QuareTix.PV.ViewModels.DBBatterieViewModel dbBatterieViewModel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return dbBatterieViewModelField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { dbBatterieViewModelField = value; }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override void Intialize()
        {
            // The base setup runs first, and the lines below then set caption, commands, tree and
            // read-only state on dbProductEditViewModel.
            base.Intialize();
            var batterieViewModel = batterieService.GetBatterieViewModel(selProductID);
            dbBatterieViewModel = batterieViewModel;
            // Both recalculation commands are attached to the view model, so the battery view's
            // buttons call back into this presenter.
            dbBatterieViewModel.ReCalculateCapactiyCurrentSpline = new DelegateCommand(OnRecalculateCapacityCurrentSpline);
            dbBatterieViewModel.ReCalculateRatedVoltage = new DelegateCommand(OnRecalculateRatedVoltage);
            // OR-assignment means the constructor flag can only make the model read-only; a model
            // the service already marked read-only stays read-only when readOnly is false.
            dbBatterieViewModel.ReadOnly |= readOnly;

            //Treeview Menü
            TreeViewItemViewModel rootItem = new TreeViewItemViewModel()
            {
                Caption = Main.Properties.Resources.RS_Batterie,
                Id = -1
            };
            // Starting at -1 and pre-incrementing gives the children ids 0 to 4 (Basisdaten 0, Typ
            // 1, ElektrischeDaten 2, Kapazitaetskennlinie 3, MechanischeGroessen 4), while the
            // root keeps -1.
            int pageId = -1;
            rootItem.Childs = new List<ITreeViewItemViewModel>();
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Main.Properties.Resources.RS_Basisdaten, Id = ++pageId });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Main.Properties.Resources.RS_Typ, Id = ++pageId });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Main.Properties.Resources.RS_ElektrischeDaten, Id = ++pageId });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Main.Properties.Resources.RS_Kapazitaetskennlinie, Id = ++pageId });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Main.Properties.Resources.RS_MechanischeGroessen, Id = ++pageId });

            dbProductEditViewModel.ViewCaption = Main.Properties.Resources.RS_Batterie;
            dbProductEditViewModel.OKCommand = new DelegateCommand(OnSave, CanSave);
            dbProductEditViewModel.TreeViewSelectCommand = new DelegateCommand<object>(OnTreeViewClick);
            // The flag is copied from the battery model and then ORed with readOnly again, so the
            // outer dialog is read-only if either source says so.
            dbProductEditViewModel.ReadOnly = dbBatterieViewModel.ReadOnly;
            dbProductEditViewModel.iTreeViewItemViewModel = rootItem;
            dbProductEditViewModel.ReadOnly |= readOnly;

            // The view model is assigned before Initialize so the view can use it during
            // initialization.
            iDBProductEditView.ViewModel = dbProductEditViewModel;
            iDBProductEditView.Initialize();

            //DBBasicData
            dbBasicDataViewModel = batterieService.GetDBBasicDataViewModel(selProductID);
            // A null can-execute argument is passed here, while OKCommand is guarded by CanSave.
            dbBasicDataViewModel.NewCompanyCommand = new DelegateCommand(OnNewCompany, null);
            dbBasicDataViewModel.AddCertificationDelegate = AddCertification;
            dbBasicDataViewModel.RemoveCertificationDelegate = RemoveCertification;

            iBasicDataEdit.ViewModel = dbBasicDataViewModel;

            //Batterie
            dbEditView.ViewModel = dbBatterieViewModel;
            // Both view models are assigned before either view is initialized; the battery view is
            // initialized before the basic-data view.
            dbEditView.Initialize();
            iBasicDataEdit.Initialize();
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void OnTreeViewClick(object objField)
        {
            // The tree passes an item id, which must be a boxed int or the cast throws; the root's
            // -1 maps to page 0, so clicking the root shows Basisdaten.
            var page = (int)objField;
            if (page == -1) page = 0;
            dbBatterieViewModel.ActivePage = page;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        void OnRecalculateRatedVoltage()
        {
            // The service recalculates from the current view model contents and writes the results
            // back into the same model.
            batterieService.RecalculateRatedVoltage(dbBatterieViewModel);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        void OnSave()
        {
            // Basic data and battery data are written first, and SaveAllChangesInContext then
            // commits them, so neither part is committed without the other.
            batterieService.SaveDBBasicDataViewModel(base.dbBasicDataViewModel);
            batterieService.SaveViewModel(dbBatterieViewModel);
            batterieService.SaveAllChangesInContext();
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        bool CanSave()
        {
            // Validation runs each time the OK command's can-execute is queried, and its result is
            // stored on the product view model so the dialog can show the current errors.
            dbProductEditViewModel.ErrorDictionary = batterieService.ValidateBatterieViewModel(dbBatterieViewModel);
            // OK is enabled only when validation returns an empty dictionary.
            return dbProductEditViewModel.ErrorDictionary.Count == 0;
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        void OnRecalculateCapacityCurrentSpline()
        {
            // Recomputes the capacity/current spline values on the loaded battery model in place.
            batterieService.SetCapactiyCurrentSplineValues(dbBatterieViewModel);
        }
    }
}
