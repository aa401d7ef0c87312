/*
 * Drives the generator edit dialog with a generator view model and a basic-data view model, both
 * loaded from GeneratorService for the selected product id. Intialize must be called after
 * construction. It runs the base setup, builds a three-page tree and ORs the constructor's
 * read-only flag into each view model. It then wires the save, tree and spline commands and
 * initializes the views in a fixed order. A tree click sets the active page, and saving writes
 * both models before one final commit.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.DB
{
    public class DBGeneratorEditPresenter : DBProductEditPresenter
    {
        DBGeneratorViewModel dbGeneratorViewModelField;
        IDbEditView<DBGeneratorViewModel> dbEditViewField;

        /// <summary>
        /// Only stores dependencies; dbGeneratorViewModel stays null until Intialize runs, and
        /// every handler below dereferences it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public DBGeneratorEditPresenter(IDbEditView<DBProductEditViewModel> iDBProductEditView,
            IDbEditView<DBGeneratorViewModel> dbEditView,
            IDbEditView<DBBasicDataViewModel> iBasicDataEdit,
            GeneratorService generatorService,
            IDbViewLoader iDBViewLoader,
            Guid selProductID,
            bool readOnly
        )
            : base(iDBProductEditView, generatorService as ProductService, readOnly)
        {
            this.dbEditView = dbEditView;
            // The typed GeneratorService is used for the generator-specific calls, while base
            // receives the same instance as ProductService.
            this.generatorService = generatorService;
            this.iBasicDataEdit = iBasicDataEdit;
            this.selProductID = selProductID;
            this.iDBViewLoader = iDBViewLoader;
        }

        /// <summary>
        /// Public, so code holding the presenter can reach the loaded generator model after
        /// Intialize.
        /// </summary>
        public QuareTix.PV.ViewModels.DBGeneratorViewModel dbGeneratorViewModel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return dbGeneratorViewModelField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { dbGeneratorViewModelField = value; }
        }

        protected IDbEditView<DBGeneratorViewModel> dbEditView
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return dbEditViewField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { dbEditViewField = value; }
        }

        GeneratorService generatorServiceField;

        private GeneratorService generatorService
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return generatorServiceField; }
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set { generatorServiceField = value; }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public override void Intialize()
        {
            // The base setup comes first; afterwards this method replaces the caption, tree and
            // commands on dbProductEditViewModel.
            base.Intialize();
            dbGeneratorViewModel = generatorService.GetGeneratorViewModel(selProductID);

            //Treeview Menü
            TreeViewItemViewModel rootItem = new TreeViewItemViewModel()
            {
                Caption = Properties.Resources.RS_Zusatzgenerator,
                Id = -1
            };
            // Page ids are fixed at 0, 1 and 2 for Basisdaten, output and input values; the root
            // keeps -1, which OnTreeViewClick maps to page 0.
            rootItem.Childs = new List<ITreeViewItemViewModel>();
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Properties.Resources.RS_Basisdaten, Id = 0 });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Properties.Resources.DBBatterieInvPresenter_Intialize_Ausgangsgrößen, Id = 1 });
            rootItem.Childs.Add(new TreeViewItemViewModel() { Caption = Properties.Resources.DBBatterieInvPresenter_Intialize_Eingangsgrößen, Id = 2 });

            dbProductEditViewModel.ViewCaption = Properties.Resources.RS_Zusatzgenerator;
            dbProductEditViewModel.iTreeViewItemViewModel = rootItem;

            //DBBasicData
            dbBasicDataViewModel = generatorService.GetDBBasicDataViewModel(selProductID);
            // OR-assignment lets the constructor flag only add read-only state; a basic-data model
            // the service marked read-only stays that way.
            dbBasicDataViewModel.ReadOnly |= readOnly;
            iBasicDataEdit.ViewModel = dbBasicDataViewModel;

            // OK is enabled only while CanSave finds no validation errors.
            dbProductEditViewModel.OKCommand = new DelegateCommand(OnSave, CanSave);
            // The command wraps the one-argument OnTreeViewClick overload, which matches
            // DelegateCommand<object>.
            dbProductEditViewModel.TreeViewSelectCommand = new DelegateCommand<object>(OnTreeViewClick);
            dbProductEditViewModel.ReadOnly |= readOnly;
            dbGeneratorViewModel.ReadOnly |= readOnly;

            // The view model is assigned here, but the product view is initialized only after the
            // basic-data and generator commands below are attached.
            iDBProductEditView.ViewModel = dbProductEditViewModel;

            //DBBasicData
            dbBasicDataViewModel.NewCompanyCommand = new DelegateCommand(OnNewCompany, null);
            dbBasicDataViewModel.AddCertificationDelegate = AddCertification;
            dbBasicDataViewModel.RemoveCertificationDelegate = RemoveCertification;

            // Gives the generator view a command that recomputes the fuel consumption spline
            // through this presenter.
            dbGeneratorViewModel.RecalculateGeneratorFuelConsumptionsSpline = new DelegateCommand(OnRecalculateFuelConsumptionsSpline);

            iDBProductEditView.Initialize();

            //DBBasisGenerator
            dbEditView.ViewModel = dbGeneratorViewModel;
            // The generator view is initialized before the basic-data view; both view models are
            // already assigned at this point.
            dbEditView.Initialize();
            iBasicDataEdit.Initialize();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void OnTreeViewClick(object id, object objField)
        {
            // Ignores id and maps objField exactly like the one-argument overload: a boxed int is
            // required, and -1 becomes page 0.
            var page = (int)objField;
            if (page == -1) page = 0;
            dbGeneratorViewModel.ActivePage = page;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public void OnTreeViewClick(object objField)
        {
            // The root item's -1 maps to page 0, and a non-int argument makes the cast throw.
            var page = (int)objField;
            if (page == -1) page = 0;
            dbGeneratorViewModel.ActivePage = page;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        void OnSave()
        {
            // Basic data and generator data are written before SaveAllChangesInContext commits
            // everything in one step.
            generatorService.SaveDBBasicDataViewModel(base.dbBasicDataViewModel);
            generatorService.SaveViewModel(dbGeneratorViewModel);
            generatorService.SaveAllChangesInContext();
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        bool CanSave()
        {
            // Each can-execute query revalidates and stores the error dictionary on the product
            // view model for display.
            dbProductEditViewModel.ErrorDictionary = generatorService.ValidateGeneratorViewModel(dbGeneratorViewModel);
            return dbProductEditViewModel.ErrorDictionary.Count == 0;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        void OnRecalculateFuelConsumptionsSpline()
        {
            // Fills the generator model's fuel consumption spline values in place from its current
            // data.
            generatorService.SetGeneratorFuelConsumptionsSplineValues(dbGeneratorViewModel);
        }
    }
}
