using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using QuareTix.Common.CAD;

namespace QuareTix.PV.Main.Programmingaids
{
    static class QueryProgrammingAid
    {
        public const string WorkflowNamespacePrefix = "QuareTix.WFM.";
        private const string GuiNamespacePrefix = "QuareTix.PV.Main.GUI.";
        private static readonly Dictionary<string, WorkflowManager.MainPageItem> MainPageGuis;

        static QueryProgrammingAid()
        {
           // MainPageGuiPages is set here because its setter is private and it is read before any
           // pages are generated.
           MainPageGuis = new Dictionary<string, WorkflowManager.MainPageItem>();
           MainPageGuiPages = new Dictionary<string, WorkflowManager.Page>();
        }

        /// <summary>
        /// Erstes MainPageItem im Workflow.
        /// </summary>
        public static WorkflowManager.MainPageItem FirstMainPageItem
        {
            get
            {
                // This reads the dictionary directly and does not trigger InitializeMainPageGuis.
                // First throws InvalidOperationException while the list is still empty.
                return 
                MainPageGuis.Values.First();
            }
        }

        /// <summary>
        /// Erstellte Pages der im Workflow liegenden MainPages
        /// </summary>
        public static Dictionary<string, WorkflowManager.Page> MainPageGuiPages
        {
            get;
            private set;
        }

        /// <summary>
        /// Accessor-Methode für eine vorhandene GUI-Liste
        /// </summary>
        public static Dictionary<string, WorkflowManager.MainPageItem> MainPageGuisInfo
        {
            get
            {
                // The list is filled lazily on first access, and only while it is empty, so the
                // steps are registered once.
                if (MainPageGuis.Count == 0)
                {
                    InitializeMainPageGuis();
                }
                return MainPageGuis;
            }
        }

        /// <summary>
        /// Zurückgeben von MainPageItem
        /// </summary>
        /// <returns>MainPage</returns>
        public static WorkflowManager.MainPageItem GetMainPageItemInfo(string gui)
        {
            WorkflowManager.MainPageItem item;
            // The caller passes the bare class name, and the prefix is added here. Null is
            // returned when no step matches.
            MainPageGuis.TryGetValue(WorkflowNamespacePrefix + gui, out item);
            return item;
        }

        /// <summary>
        /// Methode zur Suche des Workflow
        /// Zurückgeben von MainPage aus Enum
        /// </summary>
        public static WorkflowManager.MainPageItem GetMainPageItemInfo(ProgramConfiguration.MainPagesEnum workflowElement)
        {
            WorkflowManager.MainPageItem item;
            // The enum's ToString yields the member name, which matches the names registered in
            // InitializeMainPageGuis.
            MainPageGuis.TryGetValue(WorkflowNamespacePrefix + workflowElement, out item);
            return item;
        }

        /// <summary>
        /// Methode zur Suche der Pages
        /// Zurückgeben der Page-Dictionary
        /// </summary>
        public static WorkflowManager.Page GetPageInfo(string gui)
        {
            WorkflowManager.Page item;
            // Null is returned for unknown names and for steps whose page was not built because
            // they are hidden.
            MainPageGuiPages.TryGetValue(WorkflowNamespacePrefix + gui, out item);
            return item;
        }

        /// <summary>
        /// Zurückgeben des ersten angezeigten MainPageItem
        /// </summary>
        public static WorkflowManager.MainPageItem FirstMainPage()
        {
            // This throws InvalidOperationException when no step has IsPageShown set.
            return
                MainPageGuis.First(p => p.Value.IsPageShown).Value;
        }

        /// <summary>
        /// Zurückgeben des letzten MainPageItem
        /// </summary>
        public static WorkflowManager.MainPageItem LastMainPage()
        {
            // This throws InvalidOperationException when no step has IsPageShown set.
            return
                MainPageGuis.Last(p => p.Value.IsPageShown).Value;
        }


        /// <summary>
        /// Erstellen von Pages anhand einzelnen MainPageItems.
        /// </summary>
        /// <param name="statusInterface">IUpdateStatus Interface.</param>
        public static void GenerateMainPageGuis(QuareTix.PV.Contracts.IUpdateStatus statusInterface)
        {
            // Pages from an earlier run are disposed before the dictionary is replaced, so their
            // window handles are released.
            if (MainPageGuiPages != null)
            {
                foreach (KeyValuePair<string, WorkflowManager.Page> kvp in MainPageGuiPages)
                {
                    kvp.Value.Dispose();
                }
                MainPageGuiPages.Clear();
                MainPageGuiPages = null;
            }

            MainPageGuiPages = new Dictionary<string, WorkflowManager.Page>();

            Type[] sig = { typeof(string) };

            foreach (KeyValuePair<string, WorkflowManager.MainPageItem> gui in MainPageGuisInfo)
            {
                // Hidden steps get no page, so GetPageInfo returns null for them.
                if (!gui.Value.IsPageVisible)
                {
                    continue;
                }

                // The page class must live under GuiNamespacePrefix with the same name as the
                // step. An unresolved name leaves type null.
                Type type = Type.GetType(GuiNamespacePrefix + gui.Value.ClassName);
                // Each page class needs a public constructor taking a single string, which
                // receives the caption.
                ConstructorInfo constructor = type.GetConstructor(sig);
                object[] args = { gui.Value.CaptionName };
                WorkflowManager.Page page = (WorkflowManager.Page)constructor.Invoke(args);
                page.StatusInterface = statusInterface;
                // The page is stored under the same prefixed identifier as its MainPageItem, so
                // both dictionaries share keys.
                MainPageGuiPages.Add(gui.Key, page);
                Common.Forms.GuiConfig.Instance.ConfigureControls(page);
                page.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;
            }

        }

        /// <summary>
        /// Aussage, ob der nachfolgende Punkt im Workflow enabled ist.
        /// </summary>
        /// <returns>enabled MainPageItem, null wenn keiner mehr enabled ist.</returns>
        public static WorkflowManager.MainPageItem GetActivePage(string name)
        {
            // Keys here carry the full "QuareTix.WFM." prefix, unlike GetMainPageItemInfo,
            // which adds it. An unknown name gives -1, so the search starts at index 0 and returns
            // the first enabled step.
            int index = MainPageGuisInfo.Keys.ToList().IndexOf(name);

            // The step order comes from the order of the Add calls in InitializeMainPageGuis.
            // Entries are never removed from MainPageGuis, so enumeration follows that order.
            for (int nextPageIndex = index + 1; nextPageIndex < MainPageGuisInfo.Keys.Count; nextPageIndex++)
            {
                if (MainPageGuisInfo.Values.ElementAt(nextPageIndex).IsPageEnabled)
                {
                    return MainPageGuisInfo.Values.ElementAt(nextPageIndex);
                }
            }

            return null;
        }

        /// <summary>
        /// Aussage, ob der vorherige Punkt im Workflow enabled ist.
        /// </summary>
        /// <returns>enabled MainPageItem, null wenn keiner mehr enabled ist.</returns>
        public static WorkflowManager.MainPageItem GetPreviousActivePage(string name)
        {
            // An unknown name gives -1, so the loop starts at -2, never runs, and null is
            // returned.
            int index = MainPageGuisInfo.Keys.ToList().IndexOf(name);

            // The search walks backwards, e.g. from Inverter (index 6) it checks 5, 4, … 0 and
            // returns the first enabled step.
            for (int nextPageIndex = index-1; nextPageIndex >= 0; nextPageIndex--)
            {
                if (MainPageGuisInfo.Values.ElementAt(nextPageIndex).IsPageEnabled)
                {
                    return MainPageGuisInfo.Values.ElementAt(nextPageIndex);
                }
            }

            return null;
        }

        /// <summary>
        /// Erstellen von MainPages mit ihren Bezeichnungen
        /// </summary>
        private static void InitializeMainPageGuis()
        {
            // The order of these calls defines the workflow order used by the next, previous,
            // first and last lookups.
            AddMainPageItemInfo("Welcome", p => Properties.Resources.RS_Willkommen);
            AddMainPageItemInfo("ProjectInformation", p => Properties.Resources.RS_Projektdaten);
            AddMainPageItemInfo("PlantType", p => Properties.Resources.RS_ArtDerAnlage);
            AddMainPageItemInfo("Consumption", p => Properties.Resources.RS_Verbrauch);

            AddMainPageItemInfo("ProjectDesign", p => Properties.Resources.RS_3D_Planung);
            AddMainPageItemInfo("PVModule", p => Properties.Resources.RS_PVModule);
            
            AddMainPageItemInfo("Inverter", p => Properties.Resources.RS_WechselrichterPlural);

            AddMainPageItemInfo("BatterySystem", p => Properties.Resources.RS_Batteriesystem);
            AddMainPageItemInfo("ElectricCables", p => Properties.Resources.RS_Kabels);
            AddMainPageItemInfo("Schematic", p => Properties.Resources.RS_Schaltplan);
            AddMainPageItemInfo("Generator", p => Properties.Resources.RS_Zusatzgenerator);
            AddMainPageItemInfo("Clusters", p => Properties.Resources.RS_Clusters);

            AddMainPageItemInfo("Economics", p => Properties.Resources.RS_Wirtschaftlichkeit);
            // Financing deliberately shares the Economics caption resource.
            AddMainPageItemInfo("Financing", p => Properties.Resources.RS_Wirtschaftlichkeit);
            AddMainPageItemInfo("Results", p => Properties.Resources.RS_Ergebnisse);
            AddMainPageItemInfo("Presentation", p => Properties.Resources.RS_Presentation);
        }

        /// <summary>
        /// Hinzufügen von MainPages in MainPageGuis.
        /// </summary>
        /// <param name="classOrProject">relevanter Klassename oder vom Projektnamen (ProgramConfiguration.MainPagesEnum).</param>
        /// <param name="caption">Bezeichnung innerhalb von properties Language Resources.</param>
        private static void AddMainPageItemInfo(string classOrProject, System.Linq.Expressions.Expression<Func<Properties.Resources, object>> caption)
        {
            // Klassenname
            WorkflowManager.MainPageItem item = new WorkflowManager.MainPageItem {
                Identifier = WorkflowNamespacePrefix + classOrProject,
                ClassName = classOrProject,
                CaptionMember = caption,
                AfterSimulation = FinishSimulationAndDisplay(classOrProject),
                After3D = Active3DCollectorSurface(classOrProject)
            };
            // A duplicate class name makes Dictionary.Add throw ArgumentException. The caption
            // expression is only stored here, not evaluated.
            MainPageGuis.Add(item.Identifier, item);

        }

        /// <summary>
        /// Aussage, ob die MainPage nach der Simulation angezeigt wird
        /// </summary>
        private static bool FinishSimulationAndDisplay(string classOrProject)
        {  
            // Only Results and Presentation are marked as shown after the simulation.
            return (classOrProject == ProgramConfiguration.MainPagesEnum.Results.ToString() // Ergebnisse
                || classOrProject == ProgramConfiguration.MainPagesEnum.Presentation.ToString()); // Anlagenpräsentation
        }

        /// <summary>
        /// Aussage, ob die MainPage nach der 3D-Planung aktiv ist
        /// </summary>
        private static bool Active3DCollectorSurface(string classOrProject)
        {
            // Welcome and every step from ProjectDesign to Financing count as active after 3D
            // planning. ProjectInformation, PlantType, Consumption, Results and Presentation do
            // not.
            return !(classOrProject == ProgramConfiguration.MainPagesEnum.ProjectInformation.ToString() || // Projektdaten
                classOrProject == ProgramConfiguration.MainPagesEnum.PlantType.ToString() ||  // Art der Anlage
                classOrProject == ProgramConfiguration.MainPagesEnum.Consumption.ToString()  ||// Verbrauch
                classOrProject == ProgramConfiguration.MainPagesEnum.Results.ToString() ||
                classOrProject == ProgramConfiguration.MainPagesEnum.Presentation.ToString());
        }    
    }
}
