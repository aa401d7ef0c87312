/*
 * Runs the database edit dialog for a grid-connected inverter. The constructor only stores its
 * collaborators. Intialize must run afterwards: it loads the inverter and basic-data view models
 * by product id, builds the navigation tree and caption lists, wires the commands and binds the
 * three views, and every handler reads what it creates. Accepting the dialog passes both view
 * models to the service and then commits through productService.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main.Properties;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.DB
{
    public class DBInverterGridConEditPresenter : DBProductEditPresenter
    {
        /// <summary>
        /// Holds the service given to the constructor, which is also handed to the base as
        /// productService, so both saves in OnAcceptDialog and the commit after them go through the
        /// object passed in.
        /// </summary>
        InverterGridConService inverterGridConService { get; set; }
        /// <summary>
        /// Null until Intialize loads it, and each handler below dereferences it.
        /// </summary>
        DbInverterGridConViewModel dbInverterGridConViewModel { get; set; }
        IDbEditView<DbInverterGridConViewModel> dbEditView { get; set; }

        /// <param name="iDBProductEditView"></param>
        /// <param name="dbEditView"></param>
        /// <param name="iBasicDataEdit"></param>
        /// <param name="service"></param>
        /// <param name="iDBViewLoader"></param>
        /// <param name="selProductID"></param>
        /// <param name="readOnly"></param>
        public DBInverterGridConEditPresenter(IDbEditView<DBProductEditViewModel> iDBProductEditView
                                            , IDbEditView<DbInverterGridConViewModel> dbEditView
                                            , IDbEditView<DBBasicDataViewModel> iBasicDataEdit
                                            ,InverterGridConService service, IDbViewLoader iDBViewLoader, Guid selProductID
                                            ,Boolean readOnly)
            : base(iDBProductEditView, service, readOnly)
        {
            this.dbEditView = dbEditView;
            this.inverterGridConService = service;
            this.iBasicDataEdit = iBasicDataEdit;
            this.selProductID = selProductID;
            this.iDBViewLoader = iDBViewLoader;
        }
        private void OnAcceptDialog()
        {
            // Both view models are handed to the service before the one commit at the end; without
            // that last call the saves would not be written out.
            inverterGridConService.SaveDbBasicDataViewModel(this.dbBasicDataViewModel);
            inverterGridConService.SaveViewModel(this.dbInverterGridConViewModel);
            this.productService.SaveAllChangesInContext();
        }
        /// <returns></returns>
        private bool OnValidateDialog()
        {
            // Rebuilds the error map on every call and stores it on the dialog view model so the
            // view can show it. The method is passed as the check for OnAcceptDialog, so OK goes
            // through only while the map is empty.
            this.dbProductEditViewModel.ErrorDictionary = this.inverterGridConService.ValidateInverterGridConViewModel(this.dbInverterGridConViewModel);
            return (this.dbProductEditViewModel.ErrorDictionary.Count == 0);
        }
        /// <param name="id"></param>
        /// <param name="objField"></param>
        public void OnTreeViewClick(object id, object objField)
        {
            // The cast throws if the parameter is not a boxed int.
            int i = (int)objField;
            // The root node's Id is -1 and it has no page of its own, so selecting it shows page
            // 0. Ids 0 to 3 are used as page numbers unchanged.
            if (i == -1)
            {
                i = 0; ;
            }
            this.dbInverterGridConViewModel.ActivePage = i;
        }
        /// <param name="objField"></param>
        public void OnTreeViewClick(object objField)
        {
            // This is the overload bound to TreeViewSelectCommand, and it maps ids the same way as
            // the one above.
            int i = (int)objField;
            if (i == -1)
            {
                i = 0;  ;
            }
            this.dbInverterGridConViewModel.ActivePage = i;
        }
        private void OnChangeNumberOfMppTracker()
        {
            // Like the two handlers below, this only passes the whole view model to the service.
            this.inverterGridConService.SetNumberOfMPPTRacker(this.dbInverterGridConViewModel);
        }
        private void OnEqualizeAllMppTrackerValues()
        {
            this.inverterGridConService.EqualizeAllMppTrackerValues(this.dbInverterGridConViewModel);
        }

        private void OnReCalculateEfficiencyPointsSpline()
        {
            this.inverterGridConService.SetCapactiyCurrentSplineValues(this.dbInverterGridConViewModel);
        }
        public override void Intialize()
        {
            // ReadOnly im base wird eventuell ueberschrieben, und muss kombiniert werden.
            base.Intialize();
            this.dbInverterGridConViewModel = this.inverterGridConService.GetInverterGridConViewModel(this.selProductID);
            // The captions are appended in a fixed order: three-phase, split-phase, then
            // two-phase. A second Intialize call would append them again.
            this.dbInverterGridConViewModel.GridConnectionCpations.Add(String.Format(Resources.RS_Phasig, 3));
            this.dbInverterGridConViewModel.GridConnectionCpations.Add(Resources.RS_SplitPhase);
            this.dbInverterGridConViewModel.GridConnectionCpations.Add(String.Format(Resources.RS_Phasig, 2));
            this.dbInverterGridConViewModel.ParallelModeCaptions.Add(Resources.RSl_ZusammenschaltenMPPnichtMoeglich);
            this.dbInverterGridConViewModel.ParallelModeCaptions.Add(Resources.RS_ZusammenschaltenMPPisMoeglich);
            this.dbInverterGridConViewModel.ParallelModeCaptions.Add(Resources.RSkeineOderAlleMPPzusmmengeschaltet);

            // The root's Id of -1 is the value OnTreeViewClick turns into page 0. The four
            // children carry the ActivePage numbers 0 to 3.
            TreeViewItemViewModel root = new TreeViewItemViewModel() { Caption = Resources.RS_Wechselrichter, Id = -1 };
            root.Childs = new List<ITreeViewItemViewModel>();
            root.Childs.Add(new TreeViewItemViewModel() { Caption = Resources.RS_Basisdaten, Id = 0 });
            root.Childs.Add(new TreeViewItemViewModel() { Caption = Resources.RS_Elektrische_Daten, Id = 1 });
            root.Childs.Add(new TreeViewItemViewModel() { Caption = Resources.RS_MPP, Id = 2 });
            root.Childs.Add(new TreeViewItemViewModel() { Caption = Resources.RS_Kennlinie, Id = 3 });
            this.dbProductEditViewModel.ViewCaption = Resources.RS_Wechselrichter;
            this.dbProductEditViewModel.iTreeViewItemViewModel = root;
            // BasisdatenViewModel
            this.dbBasicDataViewModel = this.inverterGridConService.GetDBBasicDataViewModel(this.selProductID);
            // The OR lets the constructor flag force read-only and keeps a loaded read-only record
            // locked. For example, a loaded false with readOnly true gives true.
            this.dbBasicDataViewModel.ReadOnly = this.dbBasicDataViewModel.ReadOnly || this.readOnly;
            this.iBasicDataEdit.ViewModel = this.dbBasicDataViewModel;

            // DBProductEditViewModel
            this.dbProductEditViewModel.OKCommand = new DelegateCommand(OnAcceptDialog, OnValidateDialog);
            this.dbProductEditViewModel.TreeViewSelectCommand = new DelegateCommand<object>(OnTreeViewClick);
            this.dbProductEditViewModel.ReadOnly = this.dbProductEditViewModel.ReadOnly || this.readOnly;
            this.iDBProductEditView.ViewModel = this.dbProductEditViewModel;
            // These handlers in the base read dbBasicDataViewModel, so they are wired only after
            // it was loaded above.
            this.dbBasicDataViewModel.NewCompanyCommand = new DelegateCommand(this.OnNewCompany);
            this.dbBasicDataViewModel.AddCertificationDelegate = this.AddCertification;
            this.dbBasicDataViewModel.RemoveCertificationDelegate = this.RemoveCertification;

            // Wechselrichterdaten
            this.dbInverterGridConViewModel.ReadOnly = this.dbProductEditViewModel.ReadOnly || this.readOnly;
            this.dbInverterGridConViewModel.ChangeNumberOfMppTracker = new DelegateCommand(this.OnChangeNumberOfMppTracker);
            this.dbInverterGridConViewModel.EqualizeAllMppTrackerValues = new DelegateCommand(this.OnEqualizeAllMppTrackerValues);
            this.dbInverterGridConViewModel.ReCalculateEfficiencyPointsSpline = new DelegateCommand(this.OnReCalculateEfficiencyPointsSpline);

            // Initialisieren der Oberfläche.
            this.iDBProductEditView.Initialize();
            this.dbEditView.ViewModel = this.dbInverterGridConViewModel;
            this.dbEditView.Initialize();
            this.iBasicDataEdit.Initialize();
        }
    }
}
