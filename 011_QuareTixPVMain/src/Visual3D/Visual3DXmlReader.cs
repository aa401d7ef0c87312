/*
 * Imports the XML files written by a 3D layout program into the shared model reached through
 * ModelClass.Instance. It turns reference modules into module areas and inverter sections into
 * wiring systems, and it fills the shading-simulation tree, cable losses, screenshots and horizon.
 * Read3DAndImportToPVSOL first resets the model, then reads project data and wiring, and then runs
 * the conversions in a fixed order. The shading step indexes Verschaltungen by sub-system
 * position, so it must run after they are assigned. The parsed files are cached in two fields,
 * which the public conversion methods load lazily from the configured paths when they are still
 * null.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using QuareTix.Common;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.PvField;
using Inverter = QuareTix.PV.Main.Inverter;
using QuareTix.PV.Serialization;
using QuareTix.PV.Serialization1;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Serialization;
using M = QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Visual3D
{
    /// <summary>
    /// Holds the parsed files between calls, so one reader instance keeps the data from its last
    /// import. Values are written straight into the shared model rather than returned, except in
    /// Read3DAndImportToWiring.
    /// </summary>
    public class Visual3DXmlReader
    {
        /// <summary>
        /// Captured once in the constructor. If ModelClass.Instance later gets a new Visual3DModel,
        /// this reader keeps writing into the old one.
        /// </summary>
        private readonly Visual3DModel _visual3DModel;
        /// <summary>
        /// Reassigned on each call to Read3DAndImportToPVSOL. Otherwise Convert3DDataTo3DModel
        /// loads it only while it is null and never reads it again.
        /// </summary>
        private ProjektDaten_XML _projektDaten;
        /// <summary>
        /// Set from the given file by Read3DAndImportToPVSOL. CompleteShadingSimDataAfterLoad and
        /// Convert3DDataToCableModel fall back to the default wiring path only while it is null.
        /// </summary>
        private Modulverschaltung_PVSol _modulverschaltung;

        public Visual3DXmlReader()
        {
            _visual3DModel = ModelClass.Instance.Visual3DModel;
        }

        /// <summary>
        /// Reads the module-area file without changing Modulfelder or Verschaltungen. Imported
        /// areas and matching systems go into the returned DTO, and every other system becomes
        /// unbalanced-load entries.
        /// </summary>
        public InputToVerschaltungDTO Read3DAndImportToWiring()
        {
            InputToVerschaltungDTO result = new InputToVerschaltungDTO {vsListe = new VerschaltungsListe()};

            Modulverschaltung_PVSol xml = ReadXml<Modulverschaltung_PVSol>(ProgramConfiguration.ConfigInfo.Visu3DImportModulflaechen);
            //Modulflächen importieren und anlegen.
            if (xml!=null && xml.ReferenzModul != null && xml.ReferenzModul.Length > 0)
            {
                // areaList stays null when the file is missing or has no reference modules. Every
                // system then fails the check below.
                result.areaList = ImportReferenceModules(xml);
            }

            if (xml != null && xml.Verschaltung != null)
            {
                //Leistungselektronik importieren
                VerschaltungsListe importedVsListe = CreateVerschaltung(xml);

                // Replaced, not appended, so a repeated import does not keep entries from an
                // earlier call.
                ModelClass.Instance.InverterData.SchieflastListe = new List<WrSchieflast>();
                foreach (PvSystem vSimple in importedVsListe)
                {
                    // Only the first connected area id decides. A system wired to an imported area
                    // and to other areas is still kept whole in vsListe.
                    if (result.areaList != null && result.areaList.HasId(vSimple.ConnectedModulAreaIDs[0]))
                        result.vsListe.Add(vSimple);
                    else
                        Erstelle_PowerConditionListe(vSimple);
                }
            }

            // Runs even when xml is null, with areaList possibly null.
            DimensionierungsfaktorBerechnen.Recalculate(ModelClass.Instance.InverterData.Verschaltungsgrenzen, result.areaList);
            result.xml = xml;
            return result;
        }

        /// <summary>
        /// After the clears, Create3DModulAndBelegungVorhanden sets LeereAnlage to true, because
        /// Modulfelder is now empty.
        /// </summary>
        public void ResetAll()
        {
            ModelClass.Instance.PVModule.Modulfelder.Clear();

            //DC-DC Wandler löschen
            ModelClass.Instance.InverterData.Verschaltungen.Clear();
            _visual3DModel.AbsoluteKabelVerluste = 0;
            _visual3DModel.RelativeKabelVerluste = 0;
            _visual3DModel.KabelVollstaendig = false;
            _visual3DModel.AufgestVorh = false;
            Create3DModulAndBelegungVorhanden();
        }

        /// <summary>
        /// Each early return leaves the model in the reset state from ResetAll, so an incomplete 3D
        /// export shows an empty plant.
        /// </summary>
        public void Read3DAndImportToPVSOL(string fileName)
        {
            ResetAll();

            _projektDaten = ReadXml<ProjektDaten_XML>(
                ProgramConfiguration.ConfigInfo.Visu3DProjDatenPath);
            if (_projektDaten == null) 
                return;
            if (_projektDaten.Proj_DatenAllg.AnzPVModuleGesamt == null) 
                //Es wurde noch keine Visu3D Datei geladen. Vorgang wird abgebrochen.
                return;

            _modulverschaltung = ReadXml<Modulverschaltung_PVSol>(fileName);
            // Both flags are cleared before the import, so afterwards they reflect only inverters
            // that Create_WrObj replaced during this import.
            Load.InverterNotInDB = false;
            ModelClass.Instance.InverterData.HasImportedAndChangedInverters = false;
            // Uses the _projektDaten just read above, so the display values match this import.
            Convert3DDataTo3DModel();
            // Without reference modules no wiring or cable data is imported. LeereAnlage is then
            // true, since Modulfelder was cleared by ResetAll.
            if (_modulverschaltung == null || _modulverschaltung.ReferenzModul == null || _modulverschaltung.ReferenzModul.Length < 1)
                Create3DModulAndBelegungVorhanden();
            else
            {
                //Modulflächen importieren und anlegen.
                ModelClass.Instance.PVModule.Modulfelder = ImportReferenceModules(_modulverschaltung);
                //Leistungselektronik importieren
                ModelClass.Instance.InverterData.Verschaltungen = CreateVerschaltung(_modulverschaltung);
                // Must follow the Verschaltungen assignment, because it pairs each XML sub-system
                // with the PvSystem at the same position.
                CompleteShadingSimDataAfterLoad();
                Convert3DDataToCableModel();
                Create3DModulAndBelegungVorhanden();
            }
        }

        public void Read3DAndImportToPVSOL()
        {
            // Same import, using the configured default wiring path.
            Read3DAndImportToPVSOL(ProgramConfiguration.ConfigInfo.Visu3DModul_VerschaltungPath);
        }

        /// <summary>
        /// Restores the V3D_ files in Visu3DDir from those saved in the current project archive
        /// under its "Visu" folder. If the project file does not exist, nothing changes. If the
        /// archive has no Visu folder, Visu3DDir is left untouched.
        /// </summary>
        public void ReloadVisual3D()
        {
            if (!File.Exists(ModelClass.Instance.FileName))
                return;

            // A fresh GUID gives each reload its own folder, so leftovers from an earlier unpack
            // are never mixed in.
            string tempFolder = Path.Combine(ProgramConfiguration.ConfigInfo.TempDir, Guid.NewGuid().ToString());

            string visuFolder = Path.Combine(tempFolder, "Visu");

            var zip = new Zipper();
            Directory.CreateDirectory(tempFolder);
            zip.UnzipFiles(ModelClass.Instance.FileName, tempFolder);

            if (Directory.Exists(visuFolder))
            {
                // Every V3D_ file is deleted, whatever its extension, and the V3D_ files from
                // the archive are moved back in. Delete and move errors are ignored, so a locked
                // file can be left behind.
                string[] existingXmlAndJpg = Directory.GetFiles(ProgramConfiguration.ConfigInfo.Visu3DDir, "V3D_*.*");
                string[] newXmlAndJpg = Directory.GetFiles(visuFolder, "V3D_*.*");

                foreach (string completeFile in existingXmlAndJpg)
                {
                    try
                    {
                        File.Delete(completeFile);
                    }
                    catch (Exception)
                    {
                        // ignored
                    }
                }

                foreach (string completeFile in newXmlAndJpg)
                {
                    try
                    {
                        File.Move(completeFile,
                            Path.Combine(ProgramConfiguration.ConfigInfo.Visu3DDir, Path.GetFileName(completeFile)));
                    }
                    catch (Exception)
                    {
                        // ignored
                    }
                }
            }
            // Recursive delete, which removes the unpacked archive together with any files that
            // could not be moved.
            Directory.Delete(tempFolder, true);
        }

        /// <summary>
        /// Every display value is reset first. If the project file is missing or marks no loaded 3D
        /// file, the model then shows zero modules, no screenshots and shading still missing.
        /// </summary>
        public void Convert3DDataTo3DModel()
        {
            _visual3DModel.ProjScreenShot = null;
            _visual3DModel.ScrShotsProModulFL = null;
            _visual3DModel.AnzPVModuleGes.Value = 0;
            _visual3DModel.AnzPVModuleUnverschaltet.Value = 0;
            _visual3DModel.AnzBelegterFL.Value = 0;
            _visual3DModel.DirektAbschVorhanden = false;
            _visual3DModel.AbschattungFehlt = true;
            if (_projektDaten == null)
                _projektDaten = ReadXml<ProjektDaten_XML>(ProgramConfiguration.ConfigInfo.Visu3DProjDatenPath);
            if (_projektDaten == null) return;
            ProjektDaten_XMLProj_DatenAllg projektDaten_ProjDatenAllg = _projektDaten.Proj_DatenAllg;
            if (_projektDaten.Proj_DatenAllg.AnzPVModuleGesamt == null) return;
            _visual3DModel.MeteoName.Value = projektDaten_ProjDatenAllg.Standort.Name;
            _visual3DModel.LoadProjScreenShot(ProgramConfiguration.ConfigInfo.ProjScreenShot3DPath);
            if (_projektDaten.ScrShots_Premium != null)
                if (_projektDaten.ScrShots_Premium.Count() != 0)
                {
                    // One path per premium screenshot, in XML order, each file name joined to
                    // Visu3DDir.
                    _visual3DModel.ScrShotsProModulFL = new string[_projektDaten.ScrShots_Premium.Count()];
                    for (int i = 0; i < _projektDaten.ScrShots_Premium.Count(); i++)
                    {
                        ScreenShotType scrShotType = _projektDaten.ScrShots_Premium[i];
                        _visual3DModel.ScrShotsProModulFL[i] =
                            Path.Combine(
                                ProgramConfiguration.ConfigInfo.Visu3DDir, scrShotType.DateiName);
                    }
                }
            _visual3DModel.AnzPVModuleGes.Value = projektDaten_ProjDatenAllg.AnzPVModuleGesamt.ToInt();
            _visual3DModel.AnzPVModuleUnverschaltet.Value = projektDaten_ProjDatenAllg.AnzPVModuleUnverschaltet.ToInt();
            _visual3DModel.AnzBelegterFL.Value = projektDaten_ProjDatenAllg.AnzBelegterFlaechen.ToInt();
            _visual3DModel.DirektAbschVorhanden = _projektDaten.Abschattung.DirektAbschVorhanden.ToBool();
            // Inverted, so a file reporting a completed shading simulation clears the
            // missing-shading flag.
            _visual3DModel.AbschattungFehlt = !_projektDaten.Abschattung.SimDurchgefuehrt.ToBool();
            // Cleared before refilling, so repeated conversions do not duplicate the report
            // groups.
            _visual3DModel.ScreenShotsProjBericht.Clear();
            ProjektDaten_XMLScrShots_ProjBericht scrShotsProjBericht =
                _projektDaten.ScrShots_ProjBericht;
            if (scrShotsProjBericht != null)
            {
                // Five groups in fixed order, each titled from a resource string. A group with no
                // shots is left out of the report.
                Add3DModulShotImToProjectReport(scrShotsProjBericht.SchattenUmgebung, Resources.RS_Umgebung);
                Add3DModulShotImToProjectReport(scrShotsProjBericht.ModulBelegung, Resources.RS_Modulflaechen);
                Add3DModulShotImToProjectReport(scrShotsProjBericht.ModulVerschaltung, Resources.RS_Verschaltung);
                Add3DModulShotImToProjectReport(scrShotsProjBericht.HfgkVerteilung, Resources.RS_Verschattung);
                Add3DModulShotImToProjectReport(scrShotsProjBericht.KabelPlan, Resources.RS_Kabelplan);
            }
        }

        /// <summary>
        /// Builds one titled group for the project report, keeping the XML order of the shots. Each
        /// file path is resolved against Visu3DDir.
        /// </summary>
        private void Add3DModulShotImToProjectReport(ScreenShotType[] shots, string title)
        {
            if (shots == null) return;
            if (!shots.Any()) return;
            var models = new ScreenShotsPerTitle
            {
                Title = title
            };
            foreach (ScreenShotType type in shots)
            {
                var screenShot = new ScreenShot
                {
                    Description = type.Bezeichnung,
                    FilePath = Path.Combine(
                        ProgramConfiguration.ConfigInfo.Visu3DDir, type.DateiName)
                };
                models.ScreenShots.Add(screenShot);   
            }
            _visual3DModel.ScreenShotsProjBericht.Add(models);
        }

        /// <summary>
        /// Creates one ModuleArea per reference module, in XML order, and takes tilt, azimuth,
        /// module count, name and mounting from the XML. The module type is looked up in the
        /// database.
        /// </summary>
        private static ModuleAreaList ImportReferenceModules(Modulverschaltung_PVSol xml)
        {
            ModuleAreaList result = new ModuleAreaList();
            foreach (Modul_PVSOLType modul_PVSol in xml.ReferenzModul)
            {
                //Da die ID vom 3D Programm ein GUID string ist, muss dieser in ein GUID Typ konvertiert werden.
                Guid referenzFlaechenId = modul_PVSol.GUID_XML == null || modul_PVSol.GUID_XML.IsEmpty() ? Guid.NewGuid() : Guid.Parse(modul_PVSol.GUID_XML);
                var moduleArea = new ModuleArea(referenzFlaechenId, Resources.RS_Modulflaeche);


                result.Add(moduleArea);

                //Ausrichtung und Neigung sind bogenmaß und werden erneut berechnet, da wir die errechneten Werte aus dem 3D-Modul brauchen.
                //Standardparameter für Neigung und Azimut sind Grad, daher müssen wir die Bogenmaße hier umrechnen.
                double neigung = MathHelpMeth.RadToDeg(modul_PVSol.AusrichtungStatisch.Neigung.ToDouble());
                // Convert.ToInt32 rounds to the nearest integer, halves to even. For example,
                // 0.5236 rad gives about 30.0002° and stores 30.
                moduleArea.ModulneigungDirekteEingabe.Value = Convert.ToInt32(neigung);

                double azimut =  MathHelpMeth.RadToDeg(modul_PVSol.AusrichtungStatisch.Azimut.ToDouble());
                moduleArea.ModulausrichtungDirekteEingabe.Value = Convert.ToInt32(azimut);


                // Switches the area to count-based input, so the module count set just below is
                // the value in effect.
                moduleArea.IdxEingabeDirektGrafisch = ModuleArea.Generatorauslegung.Modulanzahl;
                int anzahl = modul_PVSol.ModulAnzahl.ToInt();
                moduleArea.ModulanzahlDirekteEingabe.Value = anzahl;

                moduleArea.ModulflaechenName = modul_PVSol.FlaechenBezeichnung;
                // Values above 4 become 0. The switch then swaps 0 and 2 and passes 1, 3 and 4
                // through. So 0 gives 2, 2 gives 0, 3 stays 3, and 7 becomes 0 and then 2.
                var rueckumwandlung = modul_PVSol.RandbedingungenTemperatur.Hinterlueftung.ToInt();
               if (rueckumwandlung > 4)
                    rueckumwandlung = 0;
                switch (rueckumwandlung)
                {
                    case 0:
                        rueckumwandlung = 2;
                        break;
                    case 2:
                        rueckumwandlung = 0;
                        break;
                }
                moduleArea.EinbausituationDirekteEingabe.Value = rueckumwandlung;

                //Modul in DB holen
                Guid ModuleId = new Guid(modul_PVSol.Modultyp_GUID_XML);
                using (var context = IoCFactory.Resolve<PvDbContext>())
                {
                    PvModuleService service = new PvModuleService();
                    service.Context = context;
                    var module = service.GetPvModuleFromId(ModuleId);
                    // The area is already in the result, so an unknown module type leaves it
                    // without a Modul. Continue still disposes the context, because it leaves the
                    // using block.
                    if (module == null) continue;

                    moduleArea.Modul = module;
                }
            }
            return result;
        }

        /// <summary>
        /// Adds one unbalanced-load entry per WrObj, carrying its multiplicity, AC rating and phase
        /// count.
        /// </summary>
        private void Erstelle_PowerConditionListe(PvSystem vs)
        {
            foreach (var wrObj in vs)
            {
                WrSchieflast schiefLast = new WrSchieflast(wrObj.Haeufigkeit)
                    {
                        ACNennleistung = wrObj.Inverter.AcPowerRating,
                        AnzahlPhasenInv = wrObj.Inverter.NumberOfPhases
                    };
                ModelClass.Instance.InverterData.SchieflastListe.Add(schiefLast);
            }
        }

        /// <summary>
        /// One PvSystem per sub-system. Identical inverters are merged: once an inverter with
        /// multiplicity above 1 is created, later XML inverters with the same node index are
        /// skipped. For example, three inverters with node index 1 and multiplicity 3 give one
        /// WrObj with Haeufigkeit 3.
        /// </summary>
        private VerschaltungsListe CreateVerschaltung(Modulverschaltung_PVSol xml)
        {
            VerschaltungsListe result = new VerschaltungsListe();
            //Loop für Teilanlagen
            foreach (VerschaltungTypeTeilAnlage verschalt in xml.Verschaltung.TeilAnlage)
            {
                PvSystem pvSys = new PvSystem();
                //PVSOL erlaubt mehrere WR/DC-DC Wandler mit gleichen elektrischen Eigenschaften. Die werden im PVSATO Programm in ein einzelnes Gerät geschrieben, das die Gesamtmenge als Anzahl definiert hat.
                var wrIse = new List<int>();
                //Loop für WR der Teilanlagen
                foreach (VerschaltungTypeTeilAnlageWechselRichter wrXML in verschalt.WechselRichter)
                {
                    var indexE = wrXML.AllgDaten.IndexGleicherElektrKnoten.ToInt();
                    if (wrIse.IndexOf(indexE) > -1) continue;
                    WrObj wr = new WrObj();
                    // Added before it is filled, so the system keeps XML order even though
                    // Create_WrObj completes it afterwards.
                    pvSys.Add(wr);

                // ReSharper disable once PossibleNullReferenceException
                    Create_WrObj(wrXML, wr, verschalt.AllgDaten.GUID_XML);

                    // An inverter with multiplicity 1 is not recorded, so a later one with the
                    // same index still gets its own WrObj.
                    if (wr.Haeufigkeit > 1) wrIse.Add(indexE);
                }

                result.Add(pvSys);
            }
            return result;
        }

        /// <summary>
        /// Fills a WrObj from one XML inverter. It resolves the inverter from the database, builds
        /// one MPPTracker per XML tracker, and then lets AdaptMpPs combine them.
        /// </summary>
        private void Create_WrObj(VerschaltungTypeTeilAnlageWechselRichter wrXML, WrObj wr, string verschaltungGuid)
        {
            wr.MppListe.Clear();
            wr.Haeufigkeit = wrXML.AllgDaten.HaeufigkeitGleicherElektrKnoten.ToInt();
            // Only the exact string "ja" counts. Any other value, including other casing, means no
            // optimizer.
            wr.HasLeistungsoptimierer = wrXML.AllgDaten.HatLeistungsOptimierer.Equals("ja");

            using (var context = IoCFactory.Resolve<PvDbContext>())
            {
                InverterGridConService service = new InverterGridConService();
                service.Context = context;
                var inverter = service.GetInverterFromId(new Guid(wrXML.AllgDaten.GUID_XML));
                // As when a project is loaded: an inverter missing from the database is replaced
                // by a default inverter with as many trackers, and marked as replaced.
                var importChangedInverter = inverter == null;
                if (importChangedInverter)
                {
                    Load.InverterNotInDB = true;
                    inverter = service.GetInverterFromId(new DatabaseWrapper().DefaultInverter(wrXML.MPP_Tracker.Count()).ID);
                }

                wr.Inverter = new InverterWrapper(inverter) { ImportChangedInverter = importChangedInverter };
                // Registers the chosen inverter, whether found or replaced, with the save list.
                Save.AddDbEntryToSaveXmlList(inverter.ID, inverter, context);
            }
            //MPP Tracker
            foreach (var mppXML in wrXML.MPP_Tracker)
            {

                // z is the string count and m the number of modules in the first string. Both stay
                // 0 when the tracker has no strings.
                var z = 0;
                var m = 0;
                var referenceGuid = mppXML.AllgDaten.GUID_XML;
                // An empty tracker GUID falls back to the sub-system GUID, so trackers without
                // their own id all share that one.
                var mppGuid = Guid.Parse(referenceGuid == string.Empty ? verschaltungGuid : referenceGuid);

                if (mppXML.Strang != null && mppXML.Strang[0].Modul != null)
                {
                    z = mppXML.Strang.Count();
                    m = mppXML.Strang[0].Modul.Count();
                }
                var currentMppTracker = new MPPTracker(z, m, mppGuid, wr.WrGuid);

                //Ich muss leider auf die Nummer  vertrauen, da PVSol anscheinend keine Indizes definiert.
                String bs = mppXML.AllgDaten.Nummer;
                //Da es keine Nummer gibt, erzeugen wir eine.
                bs = bs.IsEmpty() ? (wr.MppListe.Count + 1).ToString() : bs;
                var splitParallelize = bs.Split('+');
                foreach (var bezugsMpp in splitParallelize)
                {
                    int bezugsmpp = bezugsMpp.ToInt();
                    currentMppTracker.BezugsMPPs.Add(bezugsmpp - 1);
                }

                wr.MppListe.Add(currentMppTracker);
            }
            //AdaptMpPs muss immer am Schluß ausgeführt werden, wird sonst nicht richtig geladen.
            wr.AdaptMpPs();
            // Reads ParallelList only after AdaptMpPs has run on the finished tracker list.
            wr.Inverter.Eintrag = wr.ParallelList;
        }

        /// <summary>
        /// Init and the zeroed fields come first, so missing wiring or cable data leaves zero
        /// losses and false flags.
        /// </summary>
        public void Convert3DDataToCableModel()
        {
            ModelClass.Instance.KabelData.Init();
            _visual3DModel.AbsoluteKabelVerluste = 0;
            _visual3DModel.RelativeKabelVerluste = 0;
            _visual3DModel.KabelVollstaendig = false;
            _visual3DModel.AufgestVorh = false;

            if (_modulverschaltung == null) _modulverschaltung = ReadXml<Modulverschaltung_PVSol>(ProgramConfiguration.ConfigInfo.Visu3DModul_VerschaltungPath);
            if (_modulverschaltung == null) return;
            if (_modulverschaltung.Verschaltung == null) return;
            if (_modulverschaltung.Verschaltung.KabelverlusteGesamtAnlage == null) return;

            KabelverlusteGesamtAnlage anlage = _modulverschaltung.Verschaltung.KabelverlusteGesamtAnlage;
            _visual3DModel.AbsoluteKabelVerluste = anlage.AbsoluteKabelVerluste.ToDouble();
            _visual3DModel.RelativeKabelVerluste = anlage.RelativeKabelVerluste.ToDouble();
            _visual3DModel.KabelVollstaendig = anlage.KabelVollstaendig.ToBool();
            _visual3DModel.AufgestVorh = anlage.AufgestVorh.ToBool();
        }

        private void Create3DModulAndBelegungVorhanden()
        {
            // Derived only from Modulfelder, so it must be called after module areas are set or
            // cleared.
            _visual3DModel.LeereAnlage = ModelClass.Instance.PVModule.Modulfelder.Count == 0;
        }

        /// <summary>
        /// A missing file yields Convert.ChangeType(null, T). For the reference types used here
        /// this is null, which every caller tests for. DTD content is ignored and no resolver is
        /// set, so no external resources are fetched. Parse errors propagate to the caller.
        /// </summary>
        public static T ReadXml<T>(string path)
        {
            if (!File.Exists(path))
                return (T) Convert.ChangeType(null, typeof (T));
            using (TextReader textReader = new StreamReader(path))
            using (XmlReader xmlReader = XmlReader.Create(textReader,
                new XmlReaderSettings {DtdProcessing = DtdProcessing.Ignore, XmlResolver = null}))
            {
                var serializer = new XmlSerializer(typeof (T));
                return (T) Convert.ChangeType(serializer.Deserialize(xmlReader), typeof (T));
            }
        }

        /// <summary>
        /// Rebuilds ShadingEntity from the wiring XML. It pairs XML sub-system i with
        /// Verschaltungen[i], so both must come from the same file in the same order. A sub-system
        /// is skipped when the sum of its WrObj multiplicities differs from its XML inverter count.
        /// </summary>
        public void CompleteShadingSimDataAfterLoad()
        {
            if (_modulverschaltung == null) _modulverschaltung = ReadXml<Modulverschaltung_PVSol>(ProgramConfiguration.ConfigInfo.Visu3DModul_VerschaltungPath);
            if (_modulverschaltung == null) return;
            if (_modulverschaltung.Verschaltung == null) return;  

            ShadingEntity.Instance.Init();
            // Running total of WrObj objects in earlier sub-systems, so SetWrIndexMapper gets a
            // global WrObj index.
            int indexCounter = 0;
            for (int i = 0; i < _modulverschaltung.Verschaltung.TeilAnlage.Count(); i++)
            {
                VerschaltungTypeTeilAnlage parsedVerschaltung = _modulverschaltung.Verschaltung.TeilAnlage[i];
                PvSystem vSimple = ModelClass.Instance.InverterData.Verschaltungen[i];

                int wrCount = 0;
                foreach (WrObj wr in vSimple)
                {
                    wrCount += wr.Haeufigkeit;
                }
                //Ein Wert muss am Ende gleich sein.
                if (wrCount != parsedVerschaltung.WechselRichter.Count())
                    continue;

                //-> Die aller erste Ebene beinhaltet die gesammt Informationen.
                InverterSystem invSystem = ShadingEntity.Instance.NewInverterSystem();
                invSystem.ConnectedModelInvSys = vSimple;

                // k is the current WrObj and m counts XML inverters already assigned to it. For
                // example, with WrObj A of multiplicity 2 and B of multiplicity 1, XML inverters 0
                // and 1 map to A and inverter 2 to B. k ends at 2.
                int k = 0;
                int m = 0;
                for (int j = 0; j < parsedVerschaltung.WechselRichter.Count(); j++)
                {
                    VerschaltungTypeTeilAnlageWechselRichter parsedInv = parsedVerschaltung.WechselRichter[j];
                    // Every XML inverter gets its own shading inverter, even when several share
                    // one model WrObj.
                    M.Inverter inverter = invSystem.NewInverter();
                    inverter.ConnectedModelInv = vSimple[k];
                    ShadingEntity.Instance.SetWrIndexMapper(indexCounter + k);

                    m++;
                    if (vSimple[k].Haeufigkeit == m)
                    {
                        k++;
                        m = 0;
                    }
                    // Each XML tracker becomes an MPP in XML order, which keeps the shading tree
                    // aligned with the file.
                    for (int k1 = 0; k1 < parsedInv.MPP_Tracker.Count(); k1++)
                    {
                        VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker parsedMpp = parsedInv.MPP_Tracker[k1];
                        var _t = inverter.NewMPP();
                        CreateMppTracker(parsedMpp, _t);
                    }
                }
                indexCounter += k;
            }
        }

        /// <summary>
        /// Adds one string per XML string, and records each module's index into the shading array
        /// in XML order. Without strings the MPP stays empty.
        /// </summary>
        private void CreateMppTracker(VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker parsedMpp, M.MPP _t)
        {
            if (parsedMpp.Strang != null)
            {
                foreach (VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang parsedStr in parsedMpp.Strang)
                {
                    var _str = _t.NewStr();
                    foreach (ModulType parsedModule in parsedStr.Modul)
                    {
                        _str.PVModuleIndices.Add(parsedModule.AbschGrad.Index_SchattenArray.ToInt());
                    }
                }
            }
        }

        /// <summary>
        /// Fills the 3D horizon from the temporary horizon file. Its first drawing object is cast
        /// to HorizontType, and HorDat is read, or Liste_HoGradAufAzm when HorDat is null. Entry i
        /// is stored under key i, for exactly 360 entries. Negative elevations are skipped. Points
        /// are cleared first, so a missing file leaves no horizon.
        /// </summary>
        public static void HorizonFromVisu3D()
        {
           try
            {
                ModelClass.Instance.PVModule.Visu3DHorizon.HorizonPoints.Clear();
                if (File.Exists(ProgramConfiguration.ConfigInfo.Visu3DTempHorizonPath))
                {
                    var v3DImport = ReadXml<VerschDatenGesamt>(ProgramConfiguration.ConfigInfo.Visu3DTempHorizonPath);
                    var horizontType =
                        (HorizontType) (v3DImport.Szene.ZeichenObjekt[0].SpezifDaten.Item);
                    // ReSharper disable once CoVariantArrayConversion
                    Liste_HoGradAufAzmType[] azmDaten = horizontType.HorDat ?? horizontType.Liste_HoGradAufAzm;
                    for (int i = 0; i < 360; i++)
                    {
                        // Read as float, then converted to an integer elevation before the sign
                        // check.
                        double wertSturz = azmDaten[i].HoGrad.ToFloat();
                        var wert = wertSturz.ToInt();
                        if (wert < 0) continue;
                        ModelClass.Instance.PVModule.Visu3DHorizon.HorizonPoints.Add(i, wert);
                    }
                }
            }
            catch (Exception readFailed)
            {
                // Any read or cast failure reaches the caller, and the points cleared above stay
                // empty.
                throw readFailed;
            }
        }
    }

    /// <summary>
    /// Result of Read3DAndImportToWiring. It holds the parsed file, the imported areas (null when
    /// there are none) and the systems whose first area is among them.
    /// </summary>
    public class InputToVerschaltungDTO
    {
        public Modulverschaltung_PVSol xml;
        public ModuleAreaList areaList;
        public VerschaltungsListe vsListe;
    }
}
