using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using Res = QuareTix.PV.Main.Properties.Resources;

namespace QuareTix.PV.Main.WorkflowManager
{
    /// <summary>
    /// The workflow's steps in their order: one MainPageItem per step (PageItemList) and its page
    /// (PageList), both keyed by the page's name (MainPagesEnum, the welcome page "ucWelcome"), which
    /// is also the tag of its button in UcBtnPanel. A step's ClassName is the name the status panel
    /// (TiefeSeitenanzeige) summarises its page under, or the page's class name where it has no summary.
    /// Next/previous/first/last step count only the steps shown for the current project type.
    /// </summary>
    public class WorkflowSetting
    {
        public const string WelcomePage = "ucWelcome";

        private static WorkflowSetting _instance;

        private readonly Dictionary<string, Func<string, Page>> _pageFactories = new Dictionary<string, Func<string, Page>>();

        private WorkflowSetting()
        {
            PageItemList = new Dictionary<string, MainPageItem>();
            PageList = new Dictionary<string, Page>();

            Add(WelcomePage, nameof(ucWelcomePicture), r => Res.RS_Willkommen, c => new ucWelcomePicture(c));
            Add(nameof(MainPagesEnum.ucSystem), "EconomicalEfficiencyView", r => Res.RS_System, c => new ucSystem(c));
            Add(nameof(MainPagesEnum.ucProject), "ProjectView", r => Res.RS_Projektdaten, c => new ucProject(c));
            Add(nameof(MainPagesEnum.ucVerbrauch), "EnergyConsumptionView", r => Res.RS_Verbrauch, c => new ucVerbrauch(c));
            Add(nameof(MainPagesEnum.uc3DVisualization), "Visual3DView", r => Res.RS_Design3D, c => new uc3DVisualization(c));
            Add(nameof(MainPagesEnum.ucPvField), "DCCableConnectionView", r => Res.RS_PVModule, c => new ucPvField(c));
            Add(nameof(MainPagesEnum.ucInverters), "InverterConnectionView", r => Res.RS_Wechselrichter, c => new ucInverters(c), after3D: true);
            Add(nameof(MainPagesEnum.ucCable), "EnergyProductionView", r => Res.RS_Kabel, c => new ucCable(c), after3D: true);
            Add(nameof(MainPagesEnum.ucPlan), nameof(ucPlan), r => Res.RS_Schaltplan, c => new ucPlan(c), after3D: true);
            Add(nameof(MainPagesEnum.ucZusatzgenerator), "GeneratorView", r => Res.RS_Zusatzgenerator, c => new ucZusatzgenerator(c));
            Add(nameof(MainPagesEnum.ucClusters), "ClusterConfigurationView", r => Res.RS_Clusters, c => new ucClusters(c));
            Add(nameof(MainPagesEnum.ucBatterySystem), "BatterySystemView", r => Res.RS_Batteriesystem, c => new ucBatterySystem(c));
            Add(nameof(MainPagesEnum.ucEconomy), "EconomyView", r => Res.RS_Wirtschaftlichkeit, c => new ucEconomy(c));
            Add(nameof(MainPagesEnum.ucEconomyOffGrid), nameof(ucEconomyOffGrid), r => Res.RS_Wirtschaftlichkeit, c => new ucEconomyOffGrid(c));
            Add(nameof(MainPagesEnum.ucResults), nameof(ucResults), r => Res.RS_Ergebnisse, c => new ucResults(c), afterSimulation: true);
            Add(nameof(MainPagesEnum.ucPresentation), nameof(ucPresentation), r => Res.RS_Presentation, c => new ucPresentation(c), afterSimulation: true);
        }

        public static WorkflowSetting Instance => _instance ?? (_instance = new WorkflowSetting());

        public Dictionary<string, MainPageItem> PageItemList { get; }

        public Dictionary<string, Page> PageList { get; }

        public MainPageItem GetPageItem(MainPagesEnum page)
        {
            return PageItemList[page.ToString()];
        }

        public MainPageItem FirstPage()
        {
            return ShownPages().FirstOrDefault();
        }

        public MainPageItem LastPage()
        {
            return ShownPages().LastOrDefault();
        }

        /// <summary>The next shown step after the given one, or null at the end.</summary>
        public MainPageItem NextPage(string identifier)
        {
            return ShownPages().SkipWhile(p => p.Identifier != identifier).Skip(1).FirstOrDefault();
        }

        /// <summary>The shown step before the given one, or null at the start.</summary>
        public MainPageItem PreviousPage(string identifier)
        {
            return ShownPages().TakeWhile(p => p.Identifier != identifier).LastOrDefault();
        }

        /// <summary>
        /// Creates the pages anew with their captions in the current language; each reports project
        /// changes to the given status panel. Pages created before are disposed.
        /// </summary>
        public void SetTranslation(IUpdateStatus update)
        {
            foreach (var page in PageList.Values)
            {
                page.Dispose();
            }
            PageList.Clear();

            foreach (var item in PageItemList.Values)
            {
                var page = _pageFactories[item.Identifier](item.CaptionName);
                page.StatusInterface = update;
                PageList.Add(item.Identifier, page);
            }
        }

        private IEnumerable<MainPageItem> ShownPages()
        {
            return PageItemList.Values.Where(p => p.IsPageShown);
        }

        private void Add(string identifier, string className, Expression<Func<Resources, object>> caption,
            Func<string, Page> create, bool afterSimulation = false, bool after3D = false)
        {
            PageItemList.Add(identifier, new MainPageItem
            {
                Identifier = identifier,
                ClassName = className,
                CaptionMember = caption,
                AfterSimulation = afterSimulation,
                After3D = after3D
            });
            _pageFactories.Add(identifier, create);
        }
    }
}
