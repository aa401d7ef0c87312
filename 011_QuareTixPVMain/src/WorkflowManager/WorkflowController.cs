/*
 * Drives page navigation of the main window: it hands its navigation methods to the button panel
 * and main presenter as delegates, tracks the current page identifier and loads pages taken from
 * WorkflowSetting.Instance. Moving to a page that needs simulation results runs a simulation first
 * and may redirect to the presentation page. Page lists are built from enum member names;
 * ResetMainMethods makes every page of any project type visible, and SetPagesForProjectType then
 * enables only those of the current type. A static byte snapshot of the serialized project is
 * taken on the first page load and compared later by NeedSave.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.Serialization;

using QuareTix.PV.Contracts;
using System.IO.Compression;

#endregion

namespace QuareTix.PV.Main.WorkflowManager
{
    using System.Runtime.CompilerServices;
    using QuareTix.PV.Contracts;

    /// <summary>
    ///     Manage the workflow of the Energieoptimierer.
    /// </summary>
    public class WorkflowController
    {
        #region Static Fields

        /// <summary>
        ///     Temporary mem byte memory for the project to check difference.
        /// </summary>
        private static byte[] TempMemBytes = null;

        #endregion

        #region Fields

        /// <summary>
        ///     Pages that need to be shown first.
        /// </summary>
        private readonly List<string> _firstPages;

        /// <summary>
        ///     The _button panel.
        /// </summary>
        private IUcBtnPanel _ucButtonPanel;

        /// <summary>
        ///     Identifier of the current page.
        /// </summary>
        private string _currentPageIdentifier;

        /// <summary>
        ///     The _main presenter.
        /// </summary>
        private IMainPresenter _mainPresenter;

        /// <summary>
        ///     List of all visible pages.
        /// </summary>
        private List<string> _visiblePageList;

        #endregion

        #region Constructors and Destructors
        /// <summary>
        /// Only prepares the first-pages list; ButtonPanel and MainPresenter must be set before
        /// navigation, since page loading uses both without null checks.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public WorkflowController()
        {
            this._firstPages = new List<string>();
        }

        #endregion

        #region Public Properties
        /// <summary>
        /// The Button Panel.
        /// </summary>
        ///
        public IUcBtnPanel ButtonPanel
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this._ucButtonPanel = value;
                // Routes the panel's button actions back to this controller's navigation methods.
                this._ucButtonPanel.GoToSelectedItem = this.GoToSelectedItem;
                this._ucButtonPanel.GoToNextPage = this.GoToNextPage;
                this._ucButtonPanel.GoToPreviousPage = this.GoToPreviousPage;
            }
        }

        /// <summary>
        /// The Main Presenter.
        /// </summary>
        ///
        public IMainPresenter MainPresenter
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this._mainPresenter = value;
                // Gives the presenter the same navigation entry points plus the page-list and
                // translation resets.
                this._mainPresenter.GoToSelectedItem = this.GoToSelectedItem;
                this._mainPresenter.SetPagesForProjectType = this.SetPagesForProjectType;
                this._mainPresenter.ResetPagesForTranslation = this.ResetPagesForTranslation;
                this._mainPresenter.GoToNextPage = this.GoToNextPage;
                this._mainPresenter.GoToPreviousPage = this.GoToPreviousPage;
            }
        }

        #endregion

        #region Public Methods and Operators

        /// <summary>
        /// The add first pages.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void AddFirstPages()
        {
            // Both identifiers are appended to every visible and enabled page list, so the welcome
            // and language pages stay available for all project types; each call appends them
            // again.
            this._firstPages.Add("ucWelcome");
            this._firstPages.Add("ucLanguageSelection");
        }

        /// <summary>
        /// The go to next page.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void GoToNextPage()
        {
            // A null result leaves the current page unchanged; NextPage is evaluated twice with
            // the same identifier.
            if (WorkflowSetting.Instance.NextPage(this._currentPageIdentifier) != null)
            {
                this.GoToSelectedItem(WorkflowSetting.Instance.NextPage(this._currentPageIdentifier).Identifier);
            }
        }

        /// <summary>
        /// The go to previous page.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void GoToPreviousPage()
        {
            if (WorkflowSetting.Instance.PreviousPage(this._currentPageIdentifier) != null)
            {
                // Same pattern as GoToNextPage in the other direction.
                this.GoToSelectedItem(WorkflowSetting.Instance.PreviousPage(this._currentPageIdentifier).Identifier);
            }
        }

        /// <summary>
        /// The go to page.
        /// </summary>
        /// <param name="aSymbol">
        /// The identifier.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void GoToSelectedItem(string aSymbol)
        {
            // The indexer throws for an unknown identifier; NoPageChange can veto the move, in
            // which case neither the page nor the cursor changes.
            MainPageItem newMainPageItem = WorkflowSetting.Instance.PageItemList[aSymbol];
            if (ErrorController.Instance.NoPageChange(newMainPageItem.AfterSimulation, newMainPageItem.After3D))
            {
                return;
            }
           

            bool isSimulatingNecessary = newMainPageItem.AfterSimulation;

            // On the very first navigation there is no current page, so the flag stays as the
            // target page sets it.
            if (this._currentPageIdentifier != null && isSimulatingNecessary)
            {
                // Leaving ucSting never starts a simulation, and leaving ucView3DMain starts one
                // only while the simulation model string is empty; e.g. from ucView3DMain with a
                // non-empty ModelString to a page with AfterSimulation true gives false.
                isSimulatingNecessary &= !this._currentPageIdentifier.Equals("ucSting");
                isSimulatingNecessary &= !this._currentPageIdentifier.Equals("ucView3DMain")
                                         || ModelClass.Instance.Result.SimulationResults.ModelString.Equals(string.Empty);
            }

            if (isSimulatingNecessary)
            {
                this._mainPresenter.SetCursorWaiting();

                var item = new SimulationController {MainPresenter = this._mainPresenter};
                // When StartSimulation returns true the target is replaced by the presentation
                // page.
                if (item.StartSimulation())
                {
                    newMainPageItem = WorkflowSetting.Instance.GetPageItem(MainPagesEnum.ucPresentation);
                }
            }

            // Set before HandleNewMainPage, which reads it to pick the active button and the page
            // to load.
            this._currentPageIdentifier = newMainPageItem.Identifier;

            this.HandleNewMainPage(newMainPageItem);
           

            // Restores the cursor on every path past the veto, whether or not a simulation ran.
            this._mainPresenter.SetCursorDefault();
        }

        /// <summary>
        /// The set pages for project type.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetPagesForProjectType()
        {
            SystemTypeInfo systemTypeInfo = ModelClass.Instance.SystemData;
            var pt = new ProjectTypeController();

            // Starts from the pages of the current system type and adds the financial analysis
            // page when the type has one.
            List<MainPagesEnum> finA = pt.FindPagesFromId(systemTypeInfo.ID);
            if (systemTypeInfo.WithFinancialAnalysis)
            {
                finA.Add(pt.FindFianacialAnalysisPageFromId(systemTypeInfo.EcononmyID));
            }

            // Enum.GetName gives the member name, e.g. MainPagesEnum.ucPresentation becomes
            // "ucPresentation", matching the page identifiers.
            List<string> visiblePages = finA.Select(p => Enum.GetName(p.GetType(), p)).ToList();
            visiblePages.AddRange(this._firstPages);

            this.SetVisiblePages(visiblePages);
        }
        
        /// <summary>
        /// Returns true when the project cannot be serialized to memory, otherwise whatever
        /// ByteArrayCompare yields for the snapshot and the current bytes; the snapshot is null
        /// until SetTempMemBytes has run.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool NeedSave()
        {
            var bytesBefore = TempMemBytes;
            var bytesAfter = Save.SaveProjectToMemory();

            if (bytesAfter == null)
                return true;

            return Save.ByteArrayCompare(bytesBefore, bytesAfter);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SetTempMemBytes()
        {
            // Baseline compared by NeedSave.
            TempMemBytes = Save.SaveProjectToMemory();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void ResetTempMemBytes()
        {
            // After this, the next HandleNewMainPage takes a new baseline.
            TempMemBytes = null;
        }

        #endregion

        #region Methods
        /// <summary>
        /// Setup order: first pages, union of the pages of all project types, button visibility,
        /// translation and delegate wiring, then navigation to the first page.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void ResetMainMethods(IUpdateStatus update)
        {
            this.AddFirstPages();
            this._visiblePageList = this.CreateFullVisiblePageList();
            this.ShowSelectedPages(this._visiblePageList);
            this.ResetPagesForTranslation(update);
            this.GoToSelectedItem(WorkflowSetting.Instance.FirstPage().Identifier);
        }

        /// <summary>
        /// The handle new main page.
        /// </summary>
        /// <param name="newMainPageItem">
        /// The new main page item.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HandleNewMainPage(MainPageItem newMainPageItem)
        {

            // Takes the baseline snapshot only when none exists, i.e. on the first page load after
            // start or reset.
            if (TempMemBytes == null)
            {
                WorkflowController.SetTempMemBytes();
            }

            this._ucButtonPanel.ActivateButton(this._currentPageIdentifier);
            // Compares by reference with the last and first page items to disable Next and Back at
            // the ends of the sequence.
            this._ucButtonPanel.SetStatusBtnNext(newMainPageItem != WorkflowSetting.Instance.LastPage());
            this._ucButtonPanel.SetStatusBtnBack(newMainPageItem != WorkflowSetting.Instance.FirstPage());

            // The page is looked up by the identifier set in GoToSelectedItem, which can differ
            // from the requested one after a simulation redirect.
            Page newPage = WorkflowSetting.Instance.PageList[this._currentPageIdentifier];

            newPage.CanResize = true;
            newPage.LoadPage();

            this._mainPresenter.LoadPage(newPage);
        }

        /// <summary>
        /// Method to reset the translation in forms
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ResetPagesForTranslation(IUpdateStatus update)
        {
            // Reset translation
            WorkflowSetting.Instance.SetTranslation(update);

            // Add event on button clicked
            Page welcomeFIX = WorkflowSetting.Instance.PageList.ContainsKey("ucWelcome")
                ? WorkflowSetting.Instance.PageList["ucWelcome"]
                : null;

            // Welcome page actions are wired only when both the presenter and the page exist,
            // after SetTranslation, so the wiring goes to the instances now in PageList.
            if (this._mainPresenter != null && welcomeFIX != null)
            {
                (welcomeFIX as ucWelcomePicture).OpenFixProject = this._mainPresenter.OpenFixProject;
                (welcomeFIX as ucWelcomePicture).OpenProject = this._mainPresenter.OpenProject;
                (welcomeFIX as ucWelcomePicture).NewProject = this._mainPresenter.NewProject;
            }

            Page ucSystemPage = WorkflowSetting.Instance.PageList.ContainsKey("ucSystem")
                ? WorkflowSetting.Instance.PageList["ucSystem"]
                : null;
            // Lets the system page re-enable pages through SetPagesForProjectType when the project
            // type changes.
            if (ucSystemPage != null)
            {
                (ucSystemPage as ucSystem).MakeNewProjectPages = this.SetPagesForProjectType;
            }
        }

        /// <summary>
        /// Union of all pages over every project type combination from the feature settings,
        /// without duplicates, with the first pages added at the end.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<string> CreateFullVisiblePageList()
        {
            var pt = new ProjectTypeController(FeatureSettings.Inst);

            var stringList = new List<string>();
            foreach (ProjectType projectType in pt.FindAllProjektTypeCombinations())
            {
                foreach (MainPagesEnum visiblePage in projectType.SystemType.PageList)
                {
                    var id = Enum.GetName(visiblePage.GetType(), visiblePage);
                    if (!stringList.Contains(id))
                    {
                        stringList.Add(id);
                    }
                }

                // Types without financial analysis contribute only their system pages.
                if (!projectType.WithFinancialAnalysis)
                {
                    continue;
                }

                var finanValueId = Enum.GetName(typeof(MainPagesEnum), projectType.FinancialAnalysisType.Page);
                if (!stringList.Contains(finanValueId))
                {
                    stringList.Add(finanValueId);
                }
            }

            stringList.AddRange(this._firstPages);
            return stringList;
        }

        /// <summary>
        /// Method who set visible buttons
        /// </summary>
        /// <param name="visiblePages">
        /// Pages that need to be visible
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ShowSelectedPages(ICollection<string> visiblePages)
        {
            foreach (KeyValuePair<string, MainPageItem> kvp in WorkflowSetting.Instance.PageItemList)
            {
                // Keys may carry a "MainPagesEnum_" prefix, e.g. "MainPagesEnum_ucPresentation" is
                // compared as "ucPresentation".
                string identifier = kvp.Key.Replace("MainPagesEnum_", string.Empty);
                kvp.Value.IsPageVisible = visiblePages.Contains(identifier);

                // Button visibility follows IsPageShown, not the IsPageVisible value just set.
                this._ucButtonPanel.SetButtonVisibility(kvp.Key, kvp.Value.IsPageShown);
            }

            // Buttons are arranged once, after all visibilities are set.
            this._ucButtonPanel.ArrangeButtons();
        }

        /// <summary>
        /// Method who set the active buttons
        /// </summary>
        /// <param name="enabledPages">
        /// Pages that needs to be enabled.
        /// </param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetVisiblePages(ICollection<string> enabledPages)
        {
            // Sets IsPageEnabled and the button's enabled state for each page, whatever the method
            // name says.
            foreach (KeyValuePair<string, MainPageItem> kvp in WorkflowSetting.Instance.PageItemList)
            {
                string identifier = kvp.Key.Replace("MainPagesEnum_", string.Empty);
                kvp.Value.IsPageEnabled = enabledPages.Contains(identifier);

                this._ucButtonPanel.SetButtonEnabled(kvp.Key, kvp.Value.IsPageEnabled);
            }

            // Reapplies visibility from the stored full list, not from enabledPages, so
            // _visiblePageList must already be built by ResetMainMethods.
            this.ShowSelectedPages(this._visiblePageList);
        }
        #endregion
    }
}
