/*
 * Gathers the current project from ModelClass.Instance and writes it to disk as XML. A project
 * save writes the main project XML, which is built from the generated PVData classes. It also
 * writes, where they apply, the economy, tariff, off-grid cluster, simulation result, 2D roof and
 * database extract files, each to its ConfigInfo path. ZipFiles then packs every one of those
 * files that exists, plus the Photoplan and 3D directories, into the chosen zip, so all writers
 * must run before it. Database products are cached as XElements in the static DbElements
 * dictionary by the Add...ToSaveXmlList methods and are emitted later by SaveDbToFile.
 * SaveProjectToMemory reuses the full save to build a temporary zip and returns the concatenated
 * XML bytes, which ByteArrayCompare compares against an earlier result.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using System.Xml.Serialization;
using Ionic.Zip;
using QuareTix.Common;
using QuareTix.PV.Serialization;
using System.Windows.Forms;
using QuareTix.PV.Main;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Calculation;
using QuareTix.PV.IoC;
using QuareTix.PV.DB;
using QuareTix.PV.Main.Presentation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Cable;
using System.Xml;

namespace QuareTix.PV.Main.Serialization
{
    /// <summary>
    /// Has only static members; the static ProductsNotToDeleteList and DbElements are filled by the
    /// Add methods and are not cleared anywhere in this class, so their entries carry over from one
    /// save to the next.
    /// </summary>
    public class Save
    {
        /// <summary>
        /// Liste mit IDs von Produkten, die nicht aus der Lokalen Datenbank gelöscht werden dürfen,weil diese in der XML-Datei referenziert werden.
        /// </summary>
        public static List<Guid> ProductsNotToDeleteList = new List<Guid>();

        /// <summary>
        /// Die Lokal aus der Datenbank ermittelten Daten, die gespeichert werden sollen, werden hier zwischengespeichert.
        /// </summary>
        public static Dictionary<Guid, XElement> DbElements { get; set; }

        #region SaveProject
        /// <summary>
        /// Writes each part of the project to its fixed ConfigInfo path and then zips them into
        /// FileName. The order matters: ZipFiles checks File.Exists on those paths, so it must run
        /// after every writer has run.
        /// </summary>
        public static void SaveProject(string FileName)
        {
            #region XMLTofiles
            // Passing true makes SaveXml include the report configuration and actually write the
            // file; ZipFiles aborts with a message if this file is missing.
            SaveXml(ProgramConfiguration.ConfigInfo.ProjectPath, true);

            // The economy zip and the tariff file are written only for projects that use the
            // economy module. ZipFiles adds whatever file is present at those paths, independently
            // of this flag.
            if (ModelClass.Instance.SystemData.WithPVSOLEconomy)
            {
                SaveEconomyXml(ProgramConfiguration.ConfigInfo.EconomyZipPath);
                SaveTariffXml(ProgramConfiguration.ConfigInfo.TariffPath);
            }

            // The cluster XML comes from the off-grid exporter and is written only for off-grid
            // systems.
            if (ModelClass.Instance.SystemData.OffGrid)
                SaveClusterXml(ProgramConfiguration.ConfigInfo.OffGridXmlPath);

            // Simulation results are written on every save, whether or not the project is off-grid
            // or uses economy.
            SaveSimerulationXML(ProgramConfiguration.ConfigInfo.SimResultsXmlPath);

            // 2D roofs are serialized only when the project has no 3D model; ZipFiles uses the
            // same Has3D test to decide whether to add the roof files.
            if (!ModelClass.Instance.SystemData.Has3D)
                Save2DRoofXml(ProgramConfiguration.ConfigInfo.RoofPath);

            // The database extract is built from the modules, inverters, batteries and tariffs the
            // model references, using DbElements as a cache, so it must run after anything that
            // fills that cache.
            SaveDbToFile(ProgramConfiguration.ConfigInfo.DbZipPath);
            #endregion

            // This is the last step. Calling it earlier would zip missing or old files.
            ZipFiles(FileName);
        }

        #endregion


        /// <summary>
        /// Builds the complete PVData tree from the model and returns it. The tree is written to
        /// path only when save is true, so callers passing false get an in-memory object without
        /// touching the disk and without the report results section.
        /// </summary>
        internal static PVData SaveXml(string path, bool save)
        {
            PVData pvData = new PVData();
            // Version number and application id identify the program that wrote the file.
            pvData.Versionsnummer = ProgramInfo.FileVersion;
            pvData.Applikation = ProgramInfo.ProgrammId;

            pvData.AnlagenTyp = new PVDataAnlagenTyp();
            pvData.AnlagenTyp.SystemType = ModelClass.Instance.SystemData.ID;
            pvData.AnlagenTyp.WithFinancialAnalysis = ModelClass.Instance.SystemData.WithFinancialAnalysis;
            // FinancialAnalysisType is set only when financial analysis is enabled; otherwise it
            // keeps its default in the serialized output.
            if(ModelClass.Instance.SystemData.WithFinancialAnalysis){
                pvData.AnlagenTyp.FinancialAnalysisType = ModelClass.Instance.SystemData.EcononmyID;
            }

            // Stores the weather file as displayed in the GUI together with the spectrum loss
            // parameter.
            pvData.Meteo = SaveWeatherFile(ModelClass.Instance.Meteo);
            pvData.ProjektdatenV1 = new PVDataProjektdatenV1();
            // This calls the private overload that takes PVDataProjektdatenV1, not the public
            // SaveProject(string) that zips the project.
            SaveProject(pvData.ProjektdatenV1);

            PvField.ModuleAreaList modulfelder = ModelClass.Instance.PVModule.Modulfelder;
            // The array gets one slot per module area, and SavePVObjekte fills every slot in list
            // order. With 3 module areas, indices 0 to 2 are written.
            pvData.PVModule = new PVDataModulfelder[modulfelder.Count];
            SavePVObjekte(pvData.PVModule, modulfelder);

            pvData.Wechselrichter = new PVDataWechselrichter();
            SaveInverter(pvData.Wechselrichter);

            pvData.Kabel = new PVDataKabel();
            SaveCable(pvData.Kabel);

            pvData.ACNetz = new PVDataACNetz();
            // Passing null makes SaveAcSettings fall back to the model's own AC grid settings.
            SaveAcSettings(pvData.ACNetz, null);
            // The report configuration is only part of a real save; with save false, Ergebnisse
            // stays unset.
            if (save)
            {
                pvData.Ergebnisse = new PVDataErgebnisse();
                ReportModelToXml(pvData.Ergebnisse, ModelClass.Instance.Result.ReportConfig);
            }

            pvData.Verbrauch = new PVDataVerbrauch();
            SaveConsumer(pvData.Verbrauch);

            pvData.Batteriesystem = new PVDataBatteriesystem();
            SaveBattery(pvData.Batteriesystem);

            // XmlSerializer writes the whole tree, including every section filled above. The using
            // block closes the writer, so the file is complete before ZipFiles reads it.
            if (save)
            {
                using (TextWriter tw = new StreamWriter(path))
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(PVData));
                    xmlSerializer.Serialize(tw, pvData);
                }
            }

            // The object is returned in both modes, so a caller can serialize or inspect it
            // differently.
            return pvData;

        }

        #region SaveXml
        /// <summary>
        /// Delegates the whole off-grid export to OffGridDataExporter, which reads the full model
        /// instance.
        /// </summary>
        private static void SaveClusterXml(string clusterPath)
        {
            new PVSOLpremium.OffGrid.OffGridDataExporter().WriteToFile(clusterPath, ModelClass.Instance);
        }

        /// <summary>
        /// Collects the project files that exist on disk, plus two directories, and writes them
        /// into one zip. The project XML is mandatory: if it is absent, an error message is shown
        /// and no zip is created.
        /// </summary>
        private static void ZipFiles(string zipName)
        {
            Zipper zip = new Zipper();
            // Sets all files of the project
            List<string> files = new List<string>();
            
            // Roof files are taken by name from the configuration rather than checked one by one
            // with File.Exists.
            if (!ModelClass.Instance.SystemData.Has3D)
            {
                string[] roofPaths = ProgramConfiguration.ConfigInfo.RoofFileNames();
                foreach (string file in roofPaths)
                    files.Add(file);
            }
            
            // Each optional file is added only if it exists, so sections that were not written in
            // this save are skipped without error.
            if (File.Exists(ProgramConfiguration.ConfigInfo.TariffPath))
                files.Add(ProgramConfiguration.ConfigInfo.TariffPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.EconomyZipPath))
                files.Add(ProgramConfiguration.ConfigInfo.EconomyZipPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.SimResultsXmlPath))
                files.Add(ProgramConfiguration.ConfigInfo.SimResultsXmlPath);
            // Hourly results are packed only when the program settings request it, even if the
            // hourly file exists.
            if (ProgramConfiguration.IniObj.Instance.Results.SaveHourlySimulationResults)
            {
                if (File.Exists(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath))
                    files.Add(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath);
            }

            if (File.Exists(ProgramConfiguration.ConfigInfo.OffGridXmlPath))
                files.Add(ProgramConfiguration.ConfigInfo.OffGridXmlPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio1Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio1Path);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio1Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio1Path);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio2Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchEinzelPrio2Path);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio2Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchLastPrio2Path);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchEinzelKeinLastabwurfPath))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchEinzelKeinLastabwurfPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchLastKeinLastabwurfPath))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchLastKeinLastabwurfPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedKeinLastabwurfPath))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchImportedKeinLastabwurfPath);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio1Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio1Path);

            if (File.Exists(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio2Path))
                files.Add(ProgramConfiguration.ConfigInfo.VerbrauchImportedPrio2Path);
           
            // The weather file referenced by the model is packed as well, so the archive carries
            // its own meteo data.
            if (File.Exists(ModelClass.Instance.Meteo.GetMeteoFile))
                files.Add(ModelClass.Instance.Meteo.GetMeteoFile);
           
            // Without the main project XML there is nothing to reopen, so the method stops here
            // before any zip is written.
            if (File.Exists(ProgramConfiguration.ConfigInfo.ProjectPath))
                files.Add(ProgramConfiguration.ConfigInfo.ProjectPath);
            else
            {
                // Builds the message from three resource strings, with the zip name and the
                // missing project path formatted in, separated by blank lines.
                string s = string.Format(Properties.Resources.RS_KonnteDateiNichtSpeichern, zipName) + Environment.NewLine + Environment.NewLine + Properties.Resources.RS_Hinweis + Environment.NewLine + Environment.NewLine + string.Format(Properties.Resources.RS_Datei_nicht_gefunden, ProgramConfiguration.ConfigInfo.ProjectPath);
                MessageBox.Show(s, Properties.Resources.RS_Fehler);
                return;
            }

            // The database extract is added without an existence check; SaveProject writes it in
            // the step just before zipping.
            files.Add(ProgramConfiguration.ConfigInfo.DbZipPath);

            List<string> directoriesToSave = new List<string>();
            #region Photoplan Directory
            //zuerst die Verzeichnisse löschen von PhotoPlan falls nötig
            foreach (ModuleArea ma in ModelClass.Instance.PVModule.Modulfelder)
            {
                // For each module area, a Photoplan folder without a valid result file is deleted.
                // The deletion has to happen before the Photoplan root directory is added below;
                // otherwise incomplete or discarded calculations would be zipped.
                PhotoPlan photoplan = new PhotoPlan(ma.ModulfeldId);

                //Falls die Result.xml nicht gültig ist, wurde die Photoplanberechnung noch nicht getätigt, bzw. diese wude verworfen
                if (!photoplan.HasValidResultFile && Directory.Exists(photoplan.Dir))
                    photoplan.DeleteFolder();
            }

            // Directories go into a separate list because Zipper.ZipFiles takes files and
            // directories as separate arguments.
            if (Directory.Exists(ProgramConfiguration.ConfigInfo.PhotoplanDir))
                directoriesToSave.Add(ProgramConfiguration.ConfigInfo.PhotoplanDir);
            #endregion

            if (Directory.Exists(ProgramConfiguration.ConfigInfo.Visu3DDir))
                directoriesToSave.Add(ProgramConfiguration.ConfigInfo.Visu3DDir);

            // All paths collected above, files and directories, go into the archive named zipName.
            zip.ZipFiles(files, directoriesToSave, zipName);
        }

        /// <summary>
        /// Copies the project metadata into the XML type: editor, commissioning date, image,
        /// description, number, title, site address, customer address and customer details. Each
        /// text value is wrapped in its own WerteType.
        /// </summary>
        private static void SaveProject(PVDataProjektdatenV1 x)
        {
            ProjectdataModel pd = ModelClass.Instance.ProjectData;

            x.Bearbeiterin = new WerteType
            {
                Value = pd.Bearbeiterin.Value
            };

            // The commissioning date is optional; when it is null, the element is left unset
            // instead of writing an empty value.
            if (pd.InbetriebnahmeDatum != null)
            {
                x.InbetriebnahmeDatum = new WerteType
                {
                    Value = pd.InbetriebnahmeDatum.Value.ToInvString()
                };
            }

            string tmpString = string.Empty;
            // The project image is stored as a Base64 string in its original RawFormat; without an
            // image, the value is an empty string.
            if (pd.Projektabbildung.Value != null){
                XmlHelper h = new XmlHelper();
                tmpString = h.ImageToBase64(pd.Projektabbildung.Value, pd.Projektabbildung.Value.RawFormat);
            }
            x.Projektabbildung = new WerteType
            {
                Value = tmpString
            };

            x.Projektbeschreibung = new WerteType
            {
                Value = pd.Projektbeschreibung.Value
            };

            x.Projektnummer = new WerteType
            {
                Value = pd.Projektnummer.Value
            };

            x.Projekttitel = new WerteType
            {
                Value = pd.Projekttitel.Value
            };

            x.AnlagenStandort = new PVDataProjektdatenV1AnlagenStandort();

            x.AnlagenStandort.City = new WerteType
            {
                Value = pd.AnlagenStandort.City.Value
            };

            x.AnlagenStandort.Contry = new WerteType
            {
                Value = pd.AnlagenStandort.Country.Value
            };

            x.AnlagenStandort.RoadAndNumber = new WerteType
            {
                Value = pd.AnlagenStandort.RoadAndNumber.Value
            };

            x.AnlagenStandort.State = new WerteType
            {
                Value = pd.AnlagenStandort.State.Value
            };

            x.AnlagenStandort.ZIPCode = new WerteType
            {
                Value = pd.AnlagenStandort.ZIPCode.Value
            };

            x.AnlagenStandort.Anschrift = new WerteType
            {
                Value = pd.AnlagenStandort.Anschrift.Value
            };

            x.KundenAdresse = new PVDataProjektdatenV1KundenAdresse();
            x.KundenAdresse.City = new WerteType
            {
                Value = pd.KundenAdresse.City.Value
            };

            x.KundenAdresse.Contry = new WerteType
            {
                Value = pd.KundenAdresse.Country.Value
            };

            x.KundenAdresse.RoadAndNumber = new WerteType
            {
                Value = pd.KundenAdresse.RoadAndNumber.Value
            };

            x.KundenAdresse.State = new WerteType
            {
                Value = pd.KundenAdresse.State.Value
            };

            x.KundenAdresse.ZIPCode = new WerteType
            {
                Value = pd.KundenAdresse.ZIPCode.Value
            };

            x.KundenAdresse.Anschrift = new WerteType
            {
                Value = pd.KundenAdresse.Anschrift.Value
            };

            // Customer details sit under KundenAdresse, so that element must already be created
            // when these fields are assigned.
            CustomerData customerData = pd.CustomerDetails;
            x.KundenAdresse.CustomerDetails = new PVDataProjektdatenV1KundenAdresseCustomerDetails();
            PVDataProjektdatenV1KundenAdresseCustomerDetails x1 = x.KundenAdresse.CustomerDetails;

            x1.Kundennummer = new WerteType
            {
                Value = customerData.Kundennummer.Value
            };

            x1.Ansprechpartner = new WerteType
            {
                Value = customerData.Ansprechpartner.Value
            };

            x1.Unternehmen = new WerteType
            {
                Value = customerData.Unternehmen.Value
            };

            x1.Telefon = new WerteType
            {
                Value = customerData.Telefon.Value
            };

            x1.Telefax = new WerteType
            {
                Value = customerData.Telefax.Value
            };

            x1.Mail = new WerteType
            {
                Value = customerData.Mail.Value
            };
        }

        /// <summary>
        /// Builds the meteo section: the weather file as displayed in the GUI plus the simulation
        /// parameters from SaveMeteoSimulationsParameter.
        /// </summary>
        private static PVDataMeteo SaveWeatherFile(Main.Meteo.MeteoModel meteoModel)
        {
            PVDataMeteo x = new PVDataMeteo();

            x.MeteoFile = new WerteType
            {
                Value = meteoModel.GetMeteoValueForGui.Value
            };
            
            SaveMeteoSimulationsParameter(meteoModel, x);

            return x;
        }

        /// <summary>
        /// Public so that the spectrum loss value can be written into a PVDataMeteo that was
        /// created somewhere other than SaveWeatherFile.
        /// </summary>
        public static void SaveMeteoSimulationsParameter(Main.Meteo.MeteoModel meteoModel, PVDataMeteo xml)
        {
            xml.VerlusteDurchSpektrumsAbweichung = new WerteType
            {
                Value = meteoModel.VerlusteDurchSpektrumsAbweichung.Value.ToInvString()
            };
        }

        /// <summary>
        /// Fills the AC grid section from the given model, or from ModelClass.Instance.ACNetz when
        /// model is null. Voltage, phases, displacement factor, curtailment, CO2 factor and total
        /// loss are written as strings, and the two flags are written as booleans.
        /// </summary>
        internal static void SaveAcSettings(PVDataACNetz ac, Netz.ACNetzModel model)
        {
            // A null model means the project's own AC grid; SaveXml relies on this by passing
            // null.
            model = model ?? ModelClass.Instance.ACNetz;

            ac.NetzSpannung = new WerteType
            {
                Value = model.NetzSpannung.Value.ToInvString()
            };

            ac.PhasenAnzahl = new WerteType
            {
                Value = model.AnzahlPhasen.Value.ToInvString()
            };

            ac.CosPhi = new WerteType
            {
                Value = model.Verschiebefaktor.Value.ToInvString()
            };

            ac.IstProzentualeAbregelung = model.IstProzentualeAbregelung;

            ac.ProzentualeAbregelung = new WerteType
            {
                Value = model.ProzentualeAbregelung.Value.ToInvString()
            };

            ac.CO2kWh = new WerteType
            {
                Value = model.CO2kWh.Value.ToInvString()
            };

            ac.Gesamtverlust = new WerteType
            {
                Value = model.Gesamtverlust.Value.ToInvString()
            };

            if (!ModelClass.Instance.SystemData.HasCable)
            {
                ac.Gesamtverlust = new WerteType
                {
                    Value = model.Gesamtverlust.Value.ToInvString()
                };
            }

            // IsGesamtverlust tells whether the stored total loss value is in use; the value
            // itself is written in either case.
            ac.IsGesamtverlust = model.IsGesamtverlust;
        }

        /// <summary>
        /// Writes the total own consumption, taken from the first module area, into the consumption
        /// section.
        /// </summary>
        private static void SaveConsumer(PVDataVerbrauch x)
        {
            // With no module areas there is no first element to read, so Gesamtverbrauch stays
            // unset.
            if (ModelClass.Instance.PVModule.Modulfelder.Count == 0)
                return;

            //Die ProjektSimulationsParameter ( in diesem Fall der gesamte Eigenverbrauch) zum Speichern in der Verbrauch bzw. Ergebnisse XML Datei benötigt
            if (!Visual3DController.EmptyProjectAnd3D)
            {
                // Only index 0 is read; the value is taken as the project-wide own consumption,
                // not per module area.
                ValueForGui<double> ownConsumption = ModelClass.Instance.PVModule.Modulfelder[0].OwnConsumtion;
                x.Gesamtverbrauch = new WerteType
                {
                    Value = ownConsumption.Value.ToInvString()
                };
            }
        }

        //Manuelle Eingabe von Modulfeldern
        private static void SaveModuleAreaOnDefaultInput(PVDataModulfelder v, Main.PvField.ModuleArea ma)
        {
            // Name and id identify the module area; the id is written as the Guid's string form so
            // that loading can match it with inverter MPP entries and cables.
            v.Modulname = ma.ModulflaechenName;
            v.ModulfeldID = ma.ModulfeldId.ToString();
            v.Einbausituation = new WerteType
            {
                Value = ma.EinbausituationDirekteEingabe.Value.ToInvString()
            };

            // The input mode (direct or graphical) is stored as the integer value of its enum.
            v.Generatorauslegung = (int)ma.IdxEingabeDirektGrafisch;

            v.SolareDeckungsrate = new WerteType
            {
                Value = ma.RatioPVToConsumption.Value.ToInvString()
            };

            v.IsWarning = ma.IsWarning;
            
            v.Modulanzahl = new WerteType
            {
                Value = ma.ModulanzahlDirekteEingabe.Value.ToInvString()
            };

            v.GewuenschteGeneratorleistung = new WerteType
            {
                Value = ma.GewuenschteGeneratorleistung.Value.ToInvString()
            };

            v.Verluste = new PVDataModulfelderVerluste();
            v.Verluste.VerschattungsObjekt = new PVDataModulfelderVerlusteVerschattungsObjekt
            {
                ProzentualeVerschattung = new WerteType
                {
                    Value = ma.Verschattung.ProzentualeVerschattung.Value.ToInvString()
                },
                IsHorizon = ma.Verschattung.IsHorizontVerschattung
            };

            // Horizon points are stored as azimuth and elevation pairs. Keys and Values of the
            // same collection are read at the same index i, so each pair stays matched.
            if (ma.Verschattung.IsHorizontVerschattung)
            {
                v.Verluste.VerschattungsObjekt.HorizontPunkte = new PVDataModulfelderVerlusteVerschattungsObjektHorizontPunkte[ma.Verschattung.HorizonPoints.Count];
                for (int i = 0; i < ma.Verschattung.HorizonPoints.Count; i++)
                {
                    v.Verluste.VerschattungsObjekt.HorizontPunkte[i] = new PVDataModulfelderVerlusteVerschattungsObjektHorizontPunkte();
                    v.Verluste.VerschattungsObjekt.HorizontPunkte[i].Ausrichtung = ma.Verschattung.HorizonPoints.Keys.ElementAt(i);
                    v.Verluste.VerschattungsObjekt.HorizontPunkte[i].Hoehenwinkel = ma.Verschattung.HorizonPoints.Values.ElementAt(i);
                }
            }
            else
            {
                // Without horizon shading, an empty array is written instead of leaving the
                // element null.
                v.Verluste.VerschattungsObjekt.HorizontPunkte = new PVDataModulfelderVerlusteVerschattungsObjektHorizontPunkte[0];
            }

            v.Verluste.Jahr1 = new WerteType
            {
                Value = ma.Jahr1.Value.ToInvString()
            };

            v.Verluste.Jahr2 = new WerteType
            {
                Value = ma.Jahr2.Value.ToInvString()
            };

            v.Verluste.Verlust1 = new WerteType
            {
                Value = ma.Verlust1.Value.ToInvString()
            };

            v.Verluste.Verlust2 = new WerteType
            {
                Value = ma.Verlust2.Value.ToInvString()
            };

            // The degradation mode is stored as the integer value of its enum, next to the two
            // year and loss pairs above.
            v.Verluste.ModuldegradationsArt = (int)ma.IdxModuldegradation;

            // The loss parameters (albedo, soiling, diode and mismatch losses) are built by
            // SaveLoseSimulation, which is also reachable from other code because it is internal.
            v.Verluste.VerlusteSimulation = SaveLoseSimulation(ma.Simulationsparameter);

            v.Modulausrichtung = new WerteType { Value = ma.ModulausrichtungDirekteEingabe.Value.ToInvString() };
            v.Modulneigung = new WerteType { Value = ma.ModulneigungDirekteEingabe.Value.ToInvString() };

            v.ModulID = ma.ModulId.ToString();
        }

        /// <summary>
        /// Converts a module area's loss parameters into XML: albedo and soiling, each as a yearly
        /// value plus twelve monthly values, then diode and manufacturer mismatch losses.
        /// </summary>
        internal static PVDataModulfelderVerlusteVerlusteSimulation SaveLoseSimulation(VerlustePVModul vm)
        {
            PVDataModulfelderVerlusteVerlusteSimulation x = new PVDataModulfelderVerlusteVerlusteSimulation();

            x.HatAlbedoMonatswerte = vm.HatAlbedoMonatswerte;
            
            x.AlbedoJahreswert = new WerteType
            {
                Value = vm.AlbedoJahreswert.Value.ToInvString()
            };

            // The array has fixed room for 12 months. AlbedoMonatswerte must hold at most 12
            // values; fewer values leave the trailing slots null.
            x.AlbedoMonatswerte = new PVDataModulfelderVerlusteVerlusteSimulationAlbedoMonatswerte[12];

            int i = 0;
            // i runs alongside the enumeration because the source collection is iterated with
            // foreach, not by index.
            foreach (double j in vm.AlbedoMonatswerte)
            {
                x.AlbedoMonatswerte[i] = new PVDataModulfelderVerlusteVerlusteSimulationAlbedoMonatswerte
                {
                    Albedo = j.ToInvString()
                };

                i += 1;
            }

            x.HatVerschmutzungsMonatswerte = vm.HatVerschmutzungsMonatswerte;
            
            x.VerschmutzungJahreswert = new WerteType
            {
                Value = vm.VerschmutzungJahreswert.Value.ToInvString()
            };

            // The same 12-slot rule holds for the monthly soiling values; i is reset to 0 above
            // before this loop.
            x.VerschmutzungMonatswerte = new PVDataModulfelderVerlusteVerlusteSimulationVerschmutzungMonatswerte[12];

            i = 0;
            foreach (double verschmutzung in vm.VerschmutzungMonatswerte)
            {
                x.VerschmutzungMonatswerte[i] = new PVDataModulfelderVerlusteVerlusteSimulationVerschmutzungMonatswerte
                {
                    Verschmutzung = verschmutzung.ToInvString()
                };

                i += 1;
            }

            x.VerlusteInDioden = new WerteType
            {
                Value = vm.VerlusteInDioden.Value.ToInvString()
            };
            
            x.MismatchHersteller = new WerteType
            {
                Value = vm.MismatchHersteller.Value.ToInvString()
            };

            return x;
        }

        /// <summary>
        /// Fills each slot of the preallocated array x from the module area at the same index, so x
        /// must be at least as long as Modulfelder.
        /// </summary>
        private static void SavePVObjekte(PVDataModulfelder[] x, List<Main.PvField.ModuleArea> Modulfelder)
        {
            for (int j = 0; j < Modulfelder.Count; j++)
            {
                x[j] = new PVDataModulfelder();
                Main.PvField.ModuleArea ma = Modulfelder[j];
                SaveModuleAreaOnDefaultInput(x[j], ma);
            }

        }

        /// <summary>
        /// Writes one XML file per module area containing its Roof2D object. Each file name is made
        /// by inserting the area's list index before the first dot of the configured roof file
        /// name.
        /// </summary>
        private static void Save2DRoofXml(string pathRoof)
        {
            int idx = 0;

            foreach (ModuleArea def in ModelClass.Instance.PVModule.Modulfelder)
            {
                // Example: pathRoof "C:\p\roof.xml" gives roofPath "roof.xml" and dotIndex 4; the
                // first area becomes "roof0.xml", the second "roof1.xml". The file name must
                // contain a dot, and a name like "a.b.xml" becomes "a0.b.xml".
                string roofPath = Path.GetFileName(pathRoof);
                int dotIndex = roofPath.IndexOf('.');
                string roofString = roofPath.Insert(dotIndex, idx.ToString());
                // Replace swaps the file name part within the full path to produce the target path
                // for this area.
                string roofXmlPath = pathRoof.Replace(roofPath, roofString);
                using (TextWriter tw = new StreamWriter(roofXmlPath))
                {
                    XmlSerializer xmlSerializer = new XmlSerializer(typeof(Roof2D));
                    xmlSerializer.Serialize(tw, def.Roof2D);
                }
                idx++;
            }
        }

        /// <summary>
        /// Writes the inverter configuration as nested arrays: one entry per interconnection, one
        /// entry per inverter object in it, and each of those with its MPP list. After that come
        /// the interconnection limits and criteria.
        /// </summary>
        private static void SaveInverter(PVDataWechselrichter x)
        {
            // Wechselrichter 
            List<Main.Inverter.PvSystem> verschaltungen = new List<Main.Inverter.PvSystem>();
            // The interconnections are copied into a local list before the loop, so the loop
            // indexes that list rather than the model's collection.
            verschaltungen.AddRange(ModelClass.Instance.InverterData.Verschaltungen);

            x.Verschaltung = new PVDataWechselrichterVerschaltung[verschaltungen.Count];

            for (int i = 0; i < verschaltungen.Count; i++)
            {
                x.Verschaltung[i] = new PVDataWechselrichterVerschaltung();
                Main.Inverter.PvSystem wrObjs = verschaltungen[i];

                // PvSystem is used as an indexable collection of WrObj, so each interconnection's
                // array gets exactly wrObjs.Count inverter entries.
                x.Verschaltung[i].WRObj = new PVDataWechselrichterVerschaltungWRObj[wrObjs.Count];

                for (int j = 0; j < wrObjs.Count; j++)
                {
                    x.Verschaltung[i].WRObj[j] = new PVDataWechselrichterVerschaltungWRObj();
                    SaveInverterPVSystem(x.Verschaltung[i].WRObj[j], wrObjs[j]);
                }
            }

            x.Verschaltungsgrenzen = new PVDataWechselrichterVerschaltungsgrenzen();
            // Limits are written from the model's InverterData together with the project's AC grid
            // model.
            SaveInverterGrid(x.Verschaltungsgrenzen, ModelClass.Instance.InverterData.Verschaltungsgrenzen, ModelClass.Instance.ACNetz);

            x.Verschaltungskriterien = new PVDataWechselrichterVerschaltungskriterien();
            SaveInverterCriteria(x.Verschaltungskriterien, ModelClass.Instance.InverterData.Verschaltungskriterien);
        }

        /// <summary>
        /// Writes one MPP tracker. The module area part is always stored as a single element
        /// holding series count, string count and area id, followed by the list of referenced MPPs.
        /// </summary>
        private static void Save_MPPListe(PVDataWechselrichterVerschaltungWRObjMPPListe x, MPPTracker mt)
        {
            x.ModulfeldTeil = new PVDataWechselrichterVerschaltungWRObjMPPListeModulfeldTeil[1];
            x.ModulfeldTeil[0] = new PVDataWechselrichterVerschaltungWRObjMPPListeModulfeldTeil();
            x.ModulfeldTeil[0].AnzahlInReihe = mt.NumberInSeries;
            x.ModulfeldTeil[0].AnzahlStrings = mt.Strings;
            x.ModulfeldTeil[0].ModulfeldId = mt.ModuleAreaID.ToString();
            // Each referenced MPP is cast to sbyte, so values must lie between -128 and 127 to be
            // stored unchanged.
            x.MPPListe = new sbyte[mt.BezugsMPPs.Count];
            for (int i = 0; i < mt.BezugsMPPs.Count; i++)
            {
                x.MPPListe[i] = (sbyte)mt.BezugsMPPs[i];
            }
        }

        /// <summary>
        /// Stores the number of inverter types and the two connection flags; the method is
        /// internal, so other code can write criteria into its own XML object.
        /// </summary>
        internal static void SaveInverterCriteria(PVDataWechselrichterVerschaltungskriterien x, VerschaltungsKriterien vk)
        {
            x.AnzahlWRTypen = new WerteType
            {
                Value = vk.AnzahlWRTypen.Value.ToInvString()
            };

            x.IsFreeMPP = vk.IsFreeMPP;
            x.IsMaxBelegen = vk.IsMaxBelegen;
        }

        /// <summary>
        /// Copies every interconnection limit into the XML one field at a time, with numeric values
        /// as strings and the flags as booleans. The voltage and current factors appear as absolute
        /// and relative pairs.
        /// </summary>
        internal static void SaveInverterGrid(PVDataWechselrichterVerschaltungsgrenzen x, VerschaltungsGrenzen vg, Netz.ACNetzModel ac)
        {
            x.AbsMax_I_WR = new WerteType
            {
                Value = vg.AbsMaxIwr.Value.ToInvString()
            };

            x.AbsMaxDimFaktor = new WerteType
            {
                Value = vg.AbsMaxDimFaktor.Value.ToInvString()
            };

            x.AbsMaxMPP_U_Faktor = new WerteType
            {
                Value = vg.AbsMaxMppUFaktor.Value.ToInvString()
            };

            x.AbsMinDimFaktor = new WerteType
            {
                Value = vg.AbsMinDimFaktor.Value.ToInvString()
            };

            x.AbsMinMPP_U_Faktor = new WerteType
            {
                Value = vg.AbsMinMppUFaktor.Value.ToInvString()
            };

            x.GLeerU = new WerteType
            {
                Value = vg.GLeerU.Value.ToInvString()
            };

            x.GMaxMPP_U = new WerteType
            {
                Value = vg.GMaxMppU.Value.ToInvString()
            };

            x.GMinMPP_U = new WerteType
            {
                Value = vg.GMinMppU.Value.ToInvString()
            };

            x.IstDimFaktorBerechnen = vg.IstDimFaktorBerechnen;
            x.IstSchieflast = vg.IstSchieflast;

            x.RelMax_I_WR = new WerteType
            {
                Value = vg.RelMaxIwr.Value.ToInvString()
            };

            x.RelMaxDimFaktor = new WerteType
            {
                Value = vg.RelMaxDimFaktor.Value.ToInvString()
            };

            x.RelMaxMPP_U_Faktor = new WerteType
            {
                Value = vg.RelMaxMppUFaktor.Value.ToInvString()
            };

            x.RelMinDimFaktor = new WerteType
            {
                Value = vg.RelMinDimFaktor.Value.ToInvString()
            };

            x.RelMinMPP_U_Faktor = new WerteType
            {
                Value = vg.RelMinMppUFaktor.Value.ToInvString()
            };

            x.Schieflast = new WerteType
            {
                Value = vg.Schieflast.Value.ToInvString()
            };

            x.TLeerU = new WerteType
            {
                Value = vg.TleerU.Value.ToInvString()
            };

            x.TMaxMPP_U = new WerteType
            {
                Value = vg.TmaxMppU.Value.ToInvString()
            };

            x.TMinMPP_U = new WerteType
            {
                Value = vg.TminMppU.Value.ToInvString()
            };

            x.IstMaxSystemSpannung = vg.IstMaxSystemSpannung;

            x.MaxSystemSpannung = new WerteType
            {
                Value = vg.MaxSystemSpannung.Value.ToInvString()
            };

            x.NEC_Temperatures = vg.NecTemperatures;
        }

        /// <summary>
        /// Stores how often this inverter object occurs, whether it has a power optimizer and the
        /// inverter's database id, then one MPP entry per tracker.
        /// </summary>
        private static void SaveInverterPVSystem(PVDataWechselrichterVerschaltungWRObj x, WrObj r)
        {
            x.Haeufigkeit = r.Haeufigkeit;

            x.HatLeistungsOpt = r.HasLeistungsoptimierer;

            // The inverter id written here is the key that SaveDbToFile uses to put the matching
            // inverter data into the database extract.
            x.InverterID = r.Inverter.Id.ToString();

            x.MPPListe = new PVDataWechselrichterVerschaltungWRObjMPPListe[r.MppListe.Count];
            for (int i = 0; i < r.MppListe.Count; i++)
            {
                x.MPPListe[i] = new PVDataWechselrichterVerschaltungWRObjMPPListe();
                Save_MPPListe(x.MPPListe[i], r.MppListe[i]);
            }
        }

        /// <summary>
        /// Writes the battery system: manufacturer and name, power and charge limits, parallel
        /// count, voltage and SoC limits. It then adds the efficiency curve and the charge
        /// strategy.
        /// </summary>
        private static void SaveBattery(PVDataBatteriesystem x)
        {
            Main.Battery.BatterySystemModel bm = ModelClass.Instance.BatterySystem;

            x.Company = new WerteType
            {
                Value = bm.CompanyName.Value
            };

            x.SystemName = new WerteType
            {
                Value = bm.SystemName.Value
            };

            x.NominalPower = new WerteType
            {
                Value = bm.NominalPower.Value.ToInvString()
            };

            x.MaxCharge = new WerteType
            {
                Value = bm.MaxCharge.Value.ToInvString()
            };

            x.MaxDischarge = new WerteType
            {
                Value = bm.MaxDischarge.Value.ToInvString()
            };

            x.NumberOfBatteriesParrallel = new WerteType
            {
                Value = bm.NumberOfBatteriesParallel.Value.ToInvString()
            };

            x.BatteryVoltage = new WerteType
            {
                Value = bm.BatteryVoltage.Value.ToInvString()
            };

            x.MaxSoc = new WerteType
            {
                Value = bm.MaxSoc.Value.ToInvString()
            };

            x.MinSoc = new WerteType
            {
                Value = bm.MinSoc.Value.ToInvString()
            };

            // The battery type id links to the DbElements entry that SaveDbToFile writes for
            // non-off-grid projects.
            x.BatteryDBId = bm.BatteryType.ID.ToString();

            SaveEfficiencyPoints(x, bm);

            SaveLadestrategieBatterie(x, bm);
        }

        /// <summary>
        /// Speicher der Wirkungsgradpunkte, in der ProjektXML
        /// </summary>
        /// <param name="battXML">PVDataBatteriesystem</param>
        /// <param name="battModel">BatterySystemModel</param>
        public static void SaveEfficiencyPoints(PVDataBatteriesystem battXML, Main.Battery.BatterySystemModel battModel)
        {
            // The array is sized to the number of efficiency points; each key is written as the
            // load level (Auslastung) and each value as the efficiency (Wirkungsgrad), in
            // enumeration order.
            battXML.EffivencyPoints = new PVDataBatteriesystemEffivencyPoints[battModel.EfficiencyPoints.Count];
            int i = 0;
            foreach (KeyValuePair<double, double> keyValue in battModel.EfficiencyPoints)
            {
                battXML.EffivencyPoints[i] = new PVDataBatteriesystemEffivencyPoints
                {
                    Auslastung = keyValue.Key.ToInvString(),
                    Wirkungsgrad = keyValue.Value.ToInvString()
                };
                i++;
            }
        }

        /// <summary>
        /// Speicher der Ladestrategie, in der ProjektXML
        /// </summary>
        /// <param name="battXML">PVDataBatteriesystem</param>
        /// <param name="model">BatterySystemModel</param>
        public static void SaveLadestrategieBatterie(PVDataBatteriesystem battXML, Main.Battery.BatterySystemModel model)
        {
            // All eleven charge strategy values (SoC thresholds, durations and cycles) are written
            // as strings; several model names differ from their XML names, such as BoostDuration
            // becoming DauerBoost.
            battXML.SocMin = new WerteType { Value = model.SocMin.Value.ToInvString() };
            battXML.SocBoostStart = new WerteType { Value = model.SocBoostStart.Value.ToInvString() };
            battXML.SocBoostEnd = new WerteType { Value = model.SocBoostEnd.Value.ToInvString() };
            battXML.SocFloatStart = new WerteType { Value = model.SocFloatStart.Value.ToInvString() };
            battXML.SocFullEnd = new WerteType { Value = model.SocFullEnd.Value.ToInvString() };
            battXML.SocEqualEnd = new WerteType { Value = model.SocEqualEnd.Value.ToInvString() };
            battXML.DauerBoost = new WerteType { Value = model.BoostDuration.Value.ToInvString() };
            battXML.DauerFull = new WerteType { Value = model.DurationFull.Value.ToInvString() };
            battXML.DauerEqual = new WerteType { Value = model.DurationEqualisation.Value.ToInvString() };
            battXML.ZyklusFull = new WerteType { Value = model.CycleFull.Value.ToInvString() };
            battXML.ZyklusEqual = new WerteType { Value = model.CycleEqualisation.Value.ToInvString() };
        }

        /// <summary>
        /// Writes one cable object per entry in the model's cable list, in list order, each with
        /// its AC data and its MPP cables.
        /// </summary>
        private static void SaveCable(PVDataKabel x)
        {
            Main.Cable.CableModel cm = ModelClass.Instance.KabelData;

            x.KabelObjekt = new PVDataKabelKabelObjekt[cm.Kabelliste.Count];
            for (int i = 0; i < cm.Kabelliste.Count; i++)
            {
                x.KabelObjekt[i] = new PVDataKabelKabelObjekt();
                SaveKabel(x.KabelObjekt[i], cm.Kabelliste[i]);
            }
        }

        /// <summary>
        /// Writes the DC and string lengths and cross sections, then the materials and switch
        /// settings; the material and switch values go through the same ToInvString call as the
        /// numbers.
        /// </summary>
        private static void SaveMPP_Kabel(PVDataKabelKabelObjektMPPKabel x, MppKabel mk)
        {
            x.KabellaengeDC = new WerteType
            {
                Value = mk.KabellaengeDc.Value.ToInvString()
            };

            x.KabellaengeString = new WerteType
            {
                Value = mk.KabellaengeString.Value.ToInvString()
            };

            x.QuerschnittDC = new WerteType
            {
                Value = mk.QuerschnittDc.Value.ToInvString()
            };

            x.QuerschnittString = new WerteType
            {
                Value = mk.QuerschnittString.Value.ToInvString()
            };

            x.KabelMaterialDC = new WerteType
            {
                Value = mk.DCKabelMaterial.ToInvString()
            };

            x.KabelMaterialString = new WerteType
            {
                Value = mk.StringKabelMaterial.ToInvString()
            };

            x.DCVerknuepfung = new WerteType
            {
                Value = mk.DCVerknüpfung.ToInvString()
            };

            x.DCTrenner = new WerteType
            {
                Value = mk.DCTrennschalter.ToInvString()
            };

        }

        /// <summary>
        /// Writes the AC length, cross section and material, plus the circuit breaker and FI
        /// settings, followed by one MPP cable entry per element of MppKabelListe.
        /// </summary>
        private static void SaveKabel(PVDataKabelKabelObjekt x, AKabel ak)
        {
            x.KabellaengeAC = new WerteType
            {
                Value = ak.KabellaengeAc.Value.ToInvString()
            };

            x.QuerschnittAC = new WerteType
            {
                Value = ak.QuerschnittAc.Value.ToInvString()
            };

            x.KabelMaterialAC = new WerteType
            {
                Value = ak.KabelMaterialAC.ToInvString()
            };

            x.Leitungsschutzschalter = ak.Leitungsschutzschalter;
            x.FI = ak.FI;

            x.MPPKabel = new PVDataKabelKabelObjektMPPKabel[ak.MppKabelListe.Count];
            for (int i = 0; i < ak.MppKabelListe.Count; i++)
            {
                x.MPPKabel[i] = new PVDataKabelKabelObjektMPPKabel();
                SaveMPP_Kabel(x.MPPKabel[i], ak.MppKabelListe[i]);
            }
        }
        
        /// <summary>
        /// EconomyPersistierung writes the economy model to the given path; SaveProject calls this
        /// only when the economy module is in use.
        /// </summary>
        private static void SaveEconomyXml(string ecoPath)
        {
            EconomyPersistierung pers = 
                new Calculation.EconomyPersistierung() { EconomyModel = ModelClass.Instance.EconomyModel };
            pers.Save(ecoPath);
        }

        /// <summary>
        /// Writes a file with root element "Variations". The first child is the demand tariff,
        /// followed by each production tariff in list order, each serialized by
        /// DataContractSerializer.
        /// </summary>
        private static void SaveTariffXml(string tarifPath)
        {
            //Erzeugt die XML-Datei mit dem Bezugstarif und allen Einspeisetarifen
            XElement tarifXml = new XElement("Variations");

            EconomyPVSOL.DemandTariffModel demTariffModel = ModelClass.Instance.DemandTariffModel;
            // The serializer is created for the object's runtime type, so derived tariff types are
            // written with their own data contract.
            System.Runtime.Serialization.DataContractSerializer serializer = new System.Runtime.Serialization.DataContractSerializer(demTariffModel.GetType());
            System.IO.MemoryStream stream = new System.IO.MemoryStream();
            serializer.WriteObject(stream, demTariffModel);
            // The stream is rewound after writing; without this, the reader would start at the end
            // and find no XML to load.
            stream.Position = 0;
            System.Xml.XmlReader xmlReadeer = System.Xml.XmlReader.Create(stream);
            XElement element = XElement.Load(xmlReadeer);
            tarifXml.Add(element);

            // A new serializer and stream are created for each production tariff, because the
            // runtime type can differ from one entry to the next.
            foreach (EconomyPVSOL.ProductionTariffModel prodTariffModel in ModelClass.Instance.ProductionTariffList.ProductionTariffModels)
            {
                serializer = new System.Runtime.Serialization.DataContractSerializer(prodTariffModel.GetType());
                stream = new System.IO.MemoryStream();
                serializer.WriteObject(stream, prodTariffModel);
                stream.Position = 0;
                xmlReadeer = System.Xml.XmlReader.Create(stream);
                element = XElement.Load(xmlReadeer);
                tarifXml.Add(element);
            }

            string fileName = tarifPath;
            // The whole tree is saved in one call, after all tariffs have been added.
            tarifXml.Save(fileName);
        }

        /// <summary>
        /// Flattens the two-level report tree into one array: each parent item is followed by its
        /// children, in order. The array is sized by GetAnzahlItems and must have room for every
        /// parent and child.
        /// </summary>
        internal static void ReportModelToXml(PVDataErgebnisse x, ReportModel rm)
        {
            // Example: parent A with 3 children and parent B with none need 5 slots. A is at 0,
            // its children at 1 to 3, and B at 4; the counter ends at 5.
            x.ReportConfigItems = new PVDataErgebnisseReportConfigItems[rm.GetAnzahlItems];
            int itemsCounted = 0;
            for (int i = 0; i < rm.Count; i++)
            {
                x.ReportConfigItems[itemsCounted] = new PVDataErgebnisseReportConfigItems();
                x.ReportConfigItems[itemsCounted].ID = rm[i].Id.ToString();
                x.ReportConfigItems[itemsCounted].IsChecked = rm[i].Checked;
                // The counter is increased before each child, so the first child lands directly
                // after its parent.
                for (int j = 0; j < rm[i].Childs.Count; j++)
                {
                    itemsCounted = itemsCounted + 1;
                    x.ReportConfigItems[itemsCounted] = new PVDataErgebnisseReportConfigItems();
                    x.ReportConfigItems[itemsCounted].ID = rm[i].Childs[j].Id.ToString();
                    x.ReportConfigItems[itemsCounted].IsChecked = rm[i].Childs[j].Checked;
                }
                // This moves past the last slot used by the current parent or child, so the next
                // parent starts in a fresh slot.
                itemsCounted = itemsCounted + 1;
            }

        }

        /// <summary>
        /// The simulation results in the model are written by SimulationResultsXmlWriter to the
        /// given path.
        /// </summary>
        private static void SaveSimerulationXML(string simulationsResultsXmlPath)
        {
            new SimulationResultsXmlWriter().SaveSimulationResults(simulationsResultsXmlPath, ModelClass.Instance.Result.SimulationResults);
        }
        #endregion

        #region Saving the Db

        /// <summary>
        /// Merkt sich den XML-Eintrag aus der Datenbank, damit dieser nicht 2Mal aus der Datenbank abgefragt werden muss.
        /// </summary>
        /// <param name="id"></param>
        /// <param name="entityXml"></param>
        public static void AddDbXmlToSaveXmlList(Guid id, XElement entityXml)
        {
            // The dictionary is created on the first call; an existing entry for the same id is
            // replaced, so the most recently cached XML for a product is the one saved.
            if (DbElements == null) DbElements = new Dictionary<Guid, XElement>();

            if (DbElements.ContainsKey(id))
                DbElements.Remove(id);

            DbElements.Add(id, entityXml);
        }

        /// <summary>
        /// Converts a tariff with a DBEntitySerializer bound to the given context and caches the
        /// XML under id, replacing any earlier entry.
        /// </summary>
        public static void AddDbTariffToSaveXmlList(Guid id, Tariff tariff, PvDbContext dbContext)
        {
            if (DbElements == null) DbElements = new Dictionary<Guid, XElement>();

            if (DbElements.ContainsKey(id))
                DbElements.Remove(id);

            using (DBEntitySerializer serializer = new DBEntitySerializer())
            {
                serializer.context = dbContext;
                DbElements.Add(id, serializer.TariffToXml(tariff));
            }
        }

        /// <summary>
        /// Merkt sich den XML-Eintrag aus der Datenbank, damit dieser nicht 2Mal aus der Datenbank abgefragt werden muss.
        /// </summary>
        /// <param name="productID"></param>
        /// <param name="product"></param>
        /// <param name="dbContext"></param>
        public static void AddDbEntryToSaveXmlList(Guid productID, Contracts.IProduct product, PvDbContext dbContext)
        {
            // Marks the product as referenced by the project file; the Contains check keeps each
            // id in the list only once.
            if (!ProductsNotToDeleteList.Contains(productID))
                ProductsNotToDeleteList.Add(productID);

            using (QuareTix.PV.DB.DBEntitySerializer serializer = new QuareTix.PV.DB.DBEntitySerializer())
            {
                serializer.context = dbContext;

                // The old entry is removed before the type checks. If the product matches none of
                // the five types below, the id ends up with no cached XML at all.
                if (DbElements == null) DbElements = new Dictionary<Guid, XElement>();

                if (DbElements.ContainsKey(productID))
                    DbElements.Remove(productID);

                // The first matching product type decides which serializer method converts it;
                // each branch returns after adding, so only one entry is added per call.
                if (product is Products_PVModule)
                {
                    DbElements.Add(productID, serializer.Products_PVModuleToXML(product as Products_PVModule));
                    return;
                }

                if (product is Products_PVInvGridConn)
                {
                    DbElements.Add(productID, serializer.Products_PVInvGridConnToXML(product as Products_PVInvGridConn));
                    return;
                }

                if (product is Products_PVInvBidirectional)
                {
                    DbElements.Add(productID, serializer.Products_PVInvBidirectionalToXML(product as Products_PVInvBidirectional));
                    return;
                }

                if (product is Products_PVBattery)
                {
                    DbElements.Add(productID, serializer.Products_PVBatteryToXML(product as Products_PVBattery));
                    return;
                }

                if (product is Products_Generator)
                {
                    DbElements.Add(productID, serializer.Products_GeneratorToXML(product as Products_Generator));
                    return;
                }
            }
        }

        /// <summary>
        /// Builds the database extract for the project, with the DB version as an attribute on the
        /// root. It adds modules, then inverters, then batteries and the generator or the single
        /// battery type, then the demand and production tariffs, and saves it to filePath.
        /// </summary>
        private static void SaveDbToFile(string filePath)
        {
            var stopWatch = System.Diagnostics.Stopwatch.StartNew();
            XElement db = new XElement("PVSOLpremiumDB");
            // The DB version attribute is written so that the loader can compare it with its own
            // database version.
            db.SetAttributeValue("Version", ProgramConfiguration.ProgramInfo.DbVersion);

            // The context is resolved from the IoC container and used for fallback queries; both
            // it and the serializer are disposed when the extract has been saved.
            using (PvDbContext context = IoCFactory.Resolve<PvDbContext>())
            using (DBEntitySerializer serializer = new DBEntitySerializer())
            {
                serializer.context = context;
                // A project without any product from the database has added nothing yet.
                if (DbElements == null) DbElements = new Dictionary<Guid, XElement>();

                // Distinct is applied to the areas and again to the module ids, so a module used
                // by several areas is written once.
                IEnumerable<PvField.ModuleArea> ModuleAreasToSave = ModelClass.Instance.PVModule.Modulfelder.Distinct();

                List<Guid> ModuleIDList = new List<Guid>();
                foreach (PvField.ModuleArea m in ModuleAreasToSave)
                {
                    ModuleIDList.Add(m.Modul.ID);
                }

                foreach (Guid m in ModuleIDList.Distinct())
                {
                    Guid ID = m;

                    // Products cached by the Add...ToSaveXmlList methods are written from
                    // DbElements; only modules and inverters fall back to a database query.
                    if (DbElements.ContainsKey(ID))
                    {
                        db.Add(DbElements[ID]);
                    }
                    else
                    {
                        // A module that is not cached is loaded by id through PvModuleService on
                        // the shared context and serialized directly.
                        PvModuleService moduleService = new PvModuleService();
                        moduleService.Context = context;
                        Products_PVModule module = moduleService.GetPvModuleFromId(ID);
                        db.Add(serializer.Products_PVModuleToXML(module));
                    }
                }

                // The id list is reused for inverters, so it is cleared first; UsedInverters
                // supplies one id per inverter object, and duplicates are removed below.
                ModuleIDList.Clear();
                foreach (WrObj w in ModelClass.Instance.InverterData.UsedInverters)
                {
                    ModuleIDList.Add(w.Inverter.Id);
                }

                // Inverters follow the same pattern as modules: cached XML is preferred, otherwise
                // the grid-connected inverter is loaded by id.
                foreach (Guid m in ModuleIDList.Distinct())
                {
                    Guid ID = m;

                    if (DbElements.ContainsKey(ID))
                    {
                        db.Add(DbElements[ID]);
                    }
                    else
                    {   
                        InverterGridConService inverterService = new InverterGridConService();
                        inverterService.Context = context;
                        Products_PVInvGridConn inverter = inverterService.GetInverterFromId(ID);
                        db.Add(serializer.Products_PVInvGridConnToXML(inverter));
                    }
                }

                ModuleIDList.Clear();
                // Off-grid projects save the battery and battery inverter of each cluster and the
                // additional generator; other projects save only the battery type. In both cases
                // an entry is written only if it is in DbElements.
                if (ModelClass.Instance.SystemData.OffGrid)
                {
                    foreach (Main.Cluster.ClusterModel cm in ModelClass.Instance.Clusterkonfiguration.Clusters)
                    {
                        ModuleIDList.Add(cm.Batterie.BatterieDBParameter.ID);
                        ModuleIDList.Add(cm.BattWechselrichter.Parameter.ID);
                    }

                    foreach (Guid m in ModuleIDList.Distinct())
                    {
                        Guid ID = m;

                        if (DbElements.ContainsKey(ID))
                        {
                            db.Add(DbElements[ID]);
                        }
                    }

                    // The generator is looked up directly by its parameter id, outside the cluster
                    // loop, so it is added at most once.
                    if (DbElements.ContainsKey(ModelClass.Instance.ZusatzgeneratorData.Parameter.ID))
                    {
                        db.Add(DbElements[ModelClass.Instance.ZusatzgeneratorData.Parameter.ID]);
                    }

                }
                else
                {
                    // For grid-connected projects, only the single battery type of the battery
                    // system is looked up.
                    if (DbElements.ContainsKey(ModelClass.Instance.BatterySystem.BatteryType.ID))
                    {
                        db.Add(DbElements[ModelClass.Instance.BatterySystem.BatteryType.ID]);
                    }
                }

                // Tariffs are added only from the cache; AddDbTariffToSaveXmlList is the method
                // that puts them there.
                if (DbElements.ContainsKey(ModelClass.Instance.DemandTariffModel.ID))
                {
                    db.Add(DbElements[ModelClass.Instance.DemandTariffModel.ID]);
                }

                foreach (QuareTix.PV.Main.EconomyPVSOL.ProductionTariffModel ptm in ModelClass.Instance.ProductionTariffList.ProductionTariffModels)
                {
                    if (DbElements.ContainsKey(ptm.ID))
                    {
                        db.Add(DbElements[ptm.ID]);
                    }
                }

                // The file is written in one call after all products have been collected.
                db.Save(filePath);
                var elapsed_ms = stopWatch.ElapsedMilliseconds;
            }
        }

        #endregion Saving the Db


        #region Report XML-File

        /// <summary>
        /// Speichert das Projekt als Zip-Datei "report_..." im übergeordneten Verzeichnis des Temp-Ordners,
        /// entpackt diese und liefert den Inhalt aller enthaltenen XML-Dateien (ohne 3D-Dateien) als Bytes.
        /// Die temporären Dateien werden anschließend gelöscht.
        /// </summary>
        /// <returns>Aneinandergehängte Bytes aller XML-Dateien, oder null bei einem Fehler</returns>
        internal static byte[] SaveProjectToMemory()
        {
            //Chnage the Name and get the new one 
            string projectdir = Directory.GetParent(ProgramConfiguration.ConfigInfo.TempDir).FullName;
            string fullprojectpath = Path.GetFullPath(ProgramConfiguration.ConfigInfo.TempDir);
            string sFullUnZipDir = fullprojectpath.TrimEnd(Path.DirectorySeparatorChar);
            // Example: TempDir "C:\Work\abc" gives projectdir "C:\Work" and the zip
            // "C:\Work\report_abc.zip"; the unpack folder below becomes "C:\Work\report_abc".
            string szipEntry = Path.Combine(projectdir, "report_" + sFullUnZipDir.Split(Path.DirectorySeparatorChar).Last() + ".zip");
            // An old report zip is deleted first; if the deletion fails, the method returns null
            // and writes nothing new.
            if (File.Exists(szipEntry))
            {
                try
                {
                    File.Delete(szipEntry);
                }
                catch (Exception)
                {
                    return null;
                }
            }
            // After a successful delete this check holds, so the full save runs and writes every
            // project file plus the zip at szipEntry.
            if (!File.Exists(szipEntry))
            {
                // This is the same SaveProject used for normal saves; it also rewrites the project
                // XML and side files in their configured paths.
                SaveProject(szipEntry);
            }

            Zipper zip = new Zipper();
            //Path to the ZIP 
            string sUnzippedDir = Path.Combine(projectdir, "report_" + sFullUnZipDir.Split(Path.DirectorySeparatorChar).Last());
            // CreateDirectory also succeeds when the folder already exists, so files from an
            // earlier run can remain next to the newly unpacked ones.
            Directory.CreateDirectory(sUnzippedDir); //Create a new Folder using the Path
            try
            {
                // If unpacking throws, null is returned, and the zip and folder stay on disk.
                zip.UnzipFiles(szipEntry, sUnzippedDir); //Unzipp the File into the Folder c:/...../Temp/...
            }
            catch (Exception)
            {
                return null;
            }


            // File order comes from Directory.GetFiles and is not sorted here, so the concatenated
            // result depends on that order; ByteArrayCompare compares these results byte by byte.
            string[] fileEntries = Directory.GetFiles(sUnzippedDir, "*.xml", SearchOption.AllDirectories);
            List<byte> output = new List<byte>();
            foreach (string item in fileEntries)
            {

                // Every path containing "3DJAN" is skipped, so those XML files do not affect the
                // result.
                if (item.Contains("3DJAN"))
                {
                    continue;
                }

                // Each file's bytes are appended in full, with no separator, so file boundaries
                // cannot be recovered from the result.
                byte[] ctx = File.ReadAllBytes(item).ToList().ToArray();

                output.AddRange(ctx);
            }

            //Delete all Temp data
            try
            {
                // Cleanup errors are swallowed; the bytes have already been read, so the result is
                // still returned.
                File.Delete(szipEntry);
                Directory.Delete(sUnzippedDir, true);
            }
            catch (Exception)
            {

            }

            //Ret the entre file 
            return output.ToArray();
        }
        /// <summary>
        /// Prüft ob das XML des Projektes schon mal versendet wurde
        /// </summary>
        /// <param name="oldfile">old bytefile of the xml</param>
        /// <param name="newfile">new bytefile of the xml</param>
        /// <returns>return true when send is nessescary, false when no send required</returns>
        internal static bool ByteArrayCompare(byte[] oldfile, byte[] newfile)
        {
            //is the File the same size
            if (newfile.Length != oldfile.Length)
            {
                // Arrays of different length always count as changed. Both arrays must be
                // non-null, and only when the lengths are equal is the content inspected.
                return true;
            }
            else
            {
                List<byte> tmp = new List<byte>();
                // This is the fixed 8-byte pattern that the second pass compares against the bytes
                // just before a new kind of difference.
                byte[] modulfeldchange =
                new[] { (byte)0, (byte)0, (byte)0, (byte)0, (byte)1, (byte)0, (byte)24, (byte)0 };
                // jump is where the second pass starts, and handover is the first index where the
                // files differ.
                int jump = 0, handover = 0;

                //check the orginal against the new one -> list -> crit
                for (int i = 0; i < oldfile.Length; i++)
                {
                    //different change? -> handover
                    if (oldfile[i] != newfile[i])
                    {
                        // Every differing byte of newfile in the first changed region is recorded
                        // in tmp.
                        tmp.Add(newfile[i]);
                        if (handover == 0)
                        {
                            // handover keeps the first differing index. A difference at index 0
                            // leaves it at 0, so no jump point is set and the second pass starts
                            // at 0.
                            handover = i;
                        }
                    }
                    //change back + list + startpoint + length > 10 -> jump
                    if (tmp.Count > 0 && oldfile[i] == newfile[i] && handover > 0 && (i - handover) > 10)
                    {
                        // The first region ends at the first equal byte more than 10 positions
                        // after handover. Example: differences at 20 to 25 and equal bytes from 26
                        // on give jump 31, because 31 - 20 = 11.
                        jump = i;
                        break;
                    }

                }

                //Same file just jump it send
                if (tmp.Count == 0)
                {
                    // If no byte differs, the files are identical and nothing needs to be sent.
                    return false;
                }

                //Checking in the list for the (modulfeldchange jump
                for (int i = jump; i < oldfile.Length; i++)
                {
                    // Differences whose new byte value already occurred in the first region are
                    // ignored; only unseen values are checked further.
                    if (oldfile[i] != newfile[i])
                    {
                        //one new value is in list at the same time,
                        if (!tmp.Contains(newfile[i]))
                        {
                            //1: read the file from the 8 Bytes before
                            List<byte> buffer = new List<byte>();

                            // The 8 bytes before position i are copied, so i must be at least 8
                            // here.
                            for (int j = i - 8; j < i; j++)
                            {

                                buffer.Add(newfile[j]);
                            }

                            //2: compare the first bytes (we know the are 8 Bytes long)
                            for (int j = 0; j < buffer.Count; j++)
                            {
                                // If any of those 8 bytes differs from the pattern, the change
                                // counts as real and the method reports that sending is needed.
                                if (buffer[j] != modulfeldchange[j])
                                {
                                    return true;
                                }
                            }

                            // After a full pattern match, i is moved 14 places and the loop adds 1
                            // more, so the next 15 bytes after the match are skipped.
                            i += 14;
                        }
                    }
                }

            }
            // This is reached when every later difference was either a byte value already seen in
            // the first region or followed the 8-byte pattern; the change then counts as not
            // requiring a send.
            return false;
        }
        #endregion Report XML-File
    }
}
