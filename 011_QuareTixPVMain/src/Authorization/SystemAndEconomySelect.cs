/*
 * Builds the catalogue of photovoltaic system types and financial-analysis variants and turns it
 * into the list of project types offered for selection. The constructor first creates the
 * financial-analysis types and then the system types. Each system type links to entries of that
 * shared list. It then expands every system into one project type per attached financial analysis.
 * The feature-settings constructor narrows that list afterwards. SelectedProjectType matches the
 * list against the global ModelClass.Instance.SystemData. The two lookup methods map a
 * financial-analysis ID or a system ID to the pages configured for it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Authorization
{
    /// <summary>
    /// Holds the fixed system and financial-analysis catalogues and the project types derived from
    /// them; instances do not share state apart from reading the global model in
    /// SelectedProjectType.
    /// </summary>
    class SystemAndEconomySelect
    {
        /// <summary>
        /// Master list of financial-analysis types; GetSystems reads it, so it must be filled
        /// before GetSystems runs.
        /// </summary>
        private readonly List<FinancialAnalysisType> _financialAnalysisTypes;
        /// <summary>
        /// Every system type defined in GetSystems, unfiltered; the page lookups and the
        /// feature-filtered constructor search this list.
        /// </summary>
        private readonly List<SystemType> _systemTypeList;
        private List<ProjectType> _projectTypes;

        /// <summary>
        /// Builds the unfiltered project list: a system with an empty FinancialAnalysisTypes list
        /// yields one project type without a financial analysis, otherwise one project type per
        /// attached analysis.
        /// </summary>
        public SystemAndEconomySelect()
        {
            // Assigned before GetSystems is called because each system's FinancialAnalysisTypes is
            // built with FindAll on this field; reversing these two lines would make GetSystems
            // read a null list.
            _financialAnalysisTypes = GetFinancialAnalysis();
            _systemTypeList = GetSystems();

            ProjectTypes = new List<ProjectType>();
            foreach (SystemType systemType in _systemTypeList)
            {
                // A system with no attached analysis still has to appear once, so it gets a
                // project type whose FinancialAnalysisType is left unset.
                if (systemType.FinancialAnalysisTypes.Count == 0)
                {
                    ProjectTypes.Add(new ProjectType(systemType));
                }
                else
                {
                    // Each system in GetSystems attaches the result of FindAll on a single ID; the
                    // IDs in the master list are distinct, so such a system yields exactly one
                    // project type here.
                    foreach (FinancialAnalysisType fin in systemType.FinancialAnalysisTypes)
                    {
                        ProjectTypes.Add(new ProjectType(systemType) { FinancialAnalysisType = fin });
                    }
                }
            }
        }

        /// <summary>
        /// Restricts the project types to those enabled in featureSettings; the chained default
        /// constructor runs first so both catalogues exist before filtering.
        /// </summary>
        public SystemAndEconomySelect(FeatureSettings featureSettings)
            : this()
        {
            // Discards the unfiltered list that the default constructor built and rebuilds it from
            // the enabled systems only.
            ProjectTypes = new List<ProjectType>();
            // Only systems whose Id appears in featureSettings.PvSystems are kept; for example
            // with PvSystems containing "113" and "033", just those two systems are considered.
            foreach (SystemType systemType in _systemTypeList.Where(systemType => featureSettings.PvSystems.Contains(systemType.Id)))
            {
                // When financial analysis is enabled, a system contributes one project type per
                // attached analysis whose ID is in EconomySystems; a system with no such match
                // contributes nothing and disappears from the list.
                if (featureSettings.FinancialAnalysis)
                {
                    foreach (FinancialAnalysisType financialAnalysisType in systemType.FinancialAnalysisTypes.Where(financialAnalysisType => featureSettings.EconomySystems.Contains(financialAnalysisType.ID)))
                    {
                        ProjectTypes.Add(new ProjectType(systemType) {FinancialAnalysisType = financialAnalysisType});
                    }
                }
                else
                {
                    // With financial analysis disabled, each enabled system appears once with no
                    // analysis, even if it has analyses attached.
                    ProjectTypes.Add(new ProjectType(systemType));
                }
            }
        }

        /// <summary>
        /// Picks the project type that matches the system and economy IDs stored in the global
        /// SystemData; returns the first list entry when nothing matches, and null only when
        /// ProjectTypes is empty.
        /// </summary>
        public ProjectType SelectedProjectType
        {
            get
            {
                ProjectType projectType;
                // The economy ID only matters for projects that use financial analysis; otherwise
                // the system ID alone decides.
                if (ModelClass.Instance.SystemData.WithFinancialAnalysis)
                {
                    // Narrows the candidates to entries of the current system; a system can occur
                    // several times, once per financial analysis.
                    var prTypes = ProjectTypes.FindAll(a => a.SystemType.Id == ModelClass.Instance.SystemData.ID);

                    // If the stored system ID is not in the list, the economy ID is matched across
                    // all project types instead, so the result may belong to a different system.
                    if (prTypes.Count == 0)
                    {
                        prTypes = ProjectTypes;
                    }

                    // Entries without a financial analysis yield null through ?. and so do not
                    // match a non-null EcononmyID. Example: with ID "113" and EcononmyID "01" in
                    // the unfiltered list, this returns the project type for system 113 with
                    // analysis 01.
                    projectType = prTypes.FirstOrDefault(a => a.FinancialAnalysisType?.ID == ModelClass.Instance.SystemData.EcononmyID);
                }
                else
                {
                    // Returns the first entry for the system, which is the one with the first
                    // attached analysis when the system has several.
                    projectType = ProjectTypes.FirstOrDefault(a => a.SystemType.Id == ModelClass.Instance.SystemData.ID);
                }

                // Fallback keeps the selection non-null whenever at least one project type exists,
                // for instance after a feature filter removed the stored system.
                return projectType ?? ProjectTypes.FirstOrDefault();
            }
        }

        /// <summary>
        /// Only the constructors assign this list; callers can read it and change its contents but
        /// cannot replace it.
        /// </summary>
        public List<ProjectType> ProjectTypes { get => _projectTypes; private set => _projectTypes = value; }

        /// <summary>
        /// Returns the page configured for a financial-analysis ID, searching the master list
        /// regardless of any feature filtering.
        /// </summary>
        public MainPagesEnum GetPageForFinancialAnalysisType(string financialAnalysisType)
        {
            // First throws InvalidOperationException when no type has this ID, so callers must
            // pass one of the IDs defined in GetFinancialAnalysis.
            FinancialAnalysisType item =
                _financialAnalysisTypes.First(s => s.ID == financialAnalysisType);

            return item.Page;
        }

        /// <summary>
        /// Returns the page list configured for a system ID, searching all system types regardless
        /// of feature filtering.
        /// </summary>
        public List<MainPagesEnum> GetPageListForSystemType(string systemType)
        {
            SystemType item = _systemTypeList.FirstOrDefault(s => s.Id == systemType);

            return item.PageList;
        }

        #region SystemTypes

        /// <summary>
        /// Defines the financial-analysis catalogue. Each entry carries an ID, a name resolved from
        /// the resource file through a delegate that ignores its argument, and the economy page
        /// used for it.
        /// </summary>
        private List<FinancialAnalysisType> GetFinancialAnalysis()
        {
            // Entries "00" and "01" both use ucEconomy; only "02" uses ucEconomyOffGrid.
            var financialAnalysisTypes = new List<FinancialAnalysisType>
                                             {
                                                 new FinancialAnalysisType("00")
                                                     {
                                                         FinancialAnalysisNameResource =
                                                             r => Resources.RS_Volleinspeisung,Page = MainPagesEnum.ucEconomy
                                                     },
                                                 new FinancialAnalysisType("01")
                                                     {
                                                         FinancialAnalysisNameResource =
                                                             r => Resources.RS_Ueberschusseinspeisung, Page = MainPagesEnum.ucEconomy
                                                     },
                                                 new FinancialAnalysisType("02")
                                                     {
                                                         FinancialAnalysisNameResource =
                                                             r => Resources.RS_PreisProKWh, Page = MainPagesEnum.ucEconomyOffGrid
                                                     }
                                             };

            return financialAnalysisTypes;
        }

        /// <summary>
        /// Defines every system type with its ID, resource name, schema image path from ConfigInfo
        /// and the pages listed for it. Each system's financial analyses are taken from
        /// _financialAnalysisTypes by ID, so the same analysis objects are shared between systems.
        /// </summary>
        private List<SystemType> GetSystems()
        {
            var systems = new List<SystemType>();

            // Like the other entries, the page list is kept in the order written here, and
            // GetPageListForSystemType returns that list for this ID.
            var st = new SystemType("112")
            {
                SystemNameResource = st_112 => Resources.RS_PVSOL_OnGrid_System3D,
                SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVVolleinspeisungPath,
                PageList = new List<MainPagesEnum>
                                      {
                                          MainPagesEnum.ucProject, 
                                          MainPagesEnum.uc3DVisualization,
                                          MainPagesEnum.ucCable,
                                          MainPagesEnum.ucPlan,
                                          MainPagesEnum.ucResults,                                          
                                          MainPagesEnum.ucPresentation,
                                      },
                FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "00")
            };

            systems.Add(st);

            // Same setup as the previous system but with ucVerbrauch added after the project page
            // and analysis "01" instead of "00".
            st = new SystemType("113")
                     {
                         SystemNameResource = st_113 => Resources.RS_PVSOL_OnGrid_WithElecticityUsage_System3D,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVUeberschussPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject, 
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.uc3DVisualization,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucPlan,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            // Adds ucBatterySystem to the pages and attaches analysis "02", which maps to the
            // ucEconomyOffGrid page.
            st = new SystemType("114")
                     {
                         SystemNameResource = st_114 => Resources.RS_PVSOL_OnGrid_WithBatteries_System3d,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVBatteriePath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject, 
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.uc3DVisualization,
                                            MainPagesEnum.ucBatterySystem,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucPlan,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "02")
                     };

            systems.Add(st);

            // Uses ucPvField and ucInverters where the earlier systems use uc3DVisualization; its
            // analysis and schema image match system "112".
            st = new SystemType("032")
                     {
                         SystemNameResource = st_032 => Resources.RS_PVSOL_OnGrid_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVVolleinspeisungPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject, 
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucPlan,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "00")
                     };

            systems.Add(st);

            st = new SystemType("033")
                     {
                         SystemNameResource = st_033 => Resources.RS_PVSOL_OnGrid_WithElecticityUsage_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVUeberschussPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucPlan,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            st = new SystemType("034")
                     {
                         SystemNameResource = st_034 => Resources.RS_PVSOL_OnGrid_WithBatteries_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVBatteriePath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucBatterySystem,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucPlan,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes =
                             _financialAnalysisTypes.FindAll(
                                 a => a.ID == "02")
                     };

            systems.Add(st);

            // Shares the name resource of systems "032" and "311", so the displayed name alone
            // does not tell these systems apart; the Id does.
            st = new SystemType("211")
                     {
                         SystemNameResource = st_211 => Resources.RS_PVSOL_OnGrid_System,                         
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVVolleinspeisungPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject, 
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes =
                             _financialAnalysisTypes.FindAll(a => a.ID == "00")
                     };

            systems.Add(st);

            st = new SystemType("212")
                     {
                         SystemNameResource = st_212 => Resources.RS_PVSOL_OnGrid_WithElecticityUsage_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVUeberschussPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            // Adds ucClusters to the pages and uses its own schema image from ConfigInfo.
            st = new SystemType("221")
                     {
                         SystemNameResource = st_221 => Resources.RS_SMA_OffGridPv,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImageSMAAnlagePath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucClusters,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "00")
                     };

            systems.Add(st);

            // Extends the previous system's pages with ucZusatzgenerator ahead of ucClusters and
            // attaches analysis "01".
            st = new SystemType("222")
                     {
                         SystemNameResource = st_222 => Resources.RS_SMA_OffGridSystem,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImageSMAAnlageBackupPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject, 
                                            MainPagesEnum.ucVerbrauch, 
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucZusatzgenerator,
                                            MainPagesEnum.ucClusters,
                                            MainPagesEnum.ucResults, 
                                            MainPagesEnum.ucPresentation
                                        },
                         FinancialAnalysisTypes = _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            // No FinancialAnalysisTypes is assigned here, so this system relies on whatever
            // default SystemType provides when the constructors read its Count.
            st = new SystemType("311")
                     {
                         SystemNameResource = st_311 => Resources.RS_PVSOL_OnGrid_System,                         
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVVolleinspeisungPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,                                            
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        }                         
                     };

            systems.Add(st);

            // Declared with an empty Id; it has the same pages as system "211" but attaches
            // analysis "01" instead of "00".
            st = new SystemType("")
                     {
                         SystemNameResource = st_fullFeedIn => Resources.RS_PVSOL_OnGrid_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVVolleinspeisungPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes =
                             _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            // Last entry; the systems are added in the order written, and that order carries into
            // ProjectTypes and decides which entry FirstOrDefault picks in SelectedProjectType.
            st = new SystemType("312")
                     {
                         SystemNameResource = st_312 => Resources.RS_PVSOL_OnGrid_WithElecticityUsage_System,
                         SchemaPath = ProgramConfiguration.ConfigInfo.ImagePVUeberschussPath,
                         PageList = new List<MainPagesEnum>
                                        {
                                            MainPagesEnum.ucProject,
                                            MainPagesEnum.ucVerbrauch,
                                            MainPagesEnum.ucPvField,
                                            MainPagesEnum.ucInverters,
                                            MainPagesEnum.ucCable,
                                            MainPagesEnum.ucResults,
                                            MainPagesEnum.ucPresentation,
                                        },
                         FinancialAnalysisTypes =
                             _financialAnalysisTypes.FindAll(a => a.ID == "01")
                     };

            systems.Add(st);

            // Returns a new list on each call.
            return systems;
        }

        #endregion
    }
}
