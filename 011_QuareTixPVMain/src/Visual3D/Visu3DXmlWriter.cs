/*
 * Builds the XML files that the external 3D visualisation reads, and writes each one to a fixed
 * path taken from ConfigInfo. Each public method fills a tree of generated serialization objects:
 * one PV module description, the inverter, MPP tracker and string wiring, a 360-entry horizon, or
 * the project header with location and unit system. Each method then passes its root object to
 * XmlSerialize, which overwrites the target file. Lengths are converted from millimetres to
 * metres, and most numbers are formatted with ToInvString. The horizon and project methods also
 * read shared state from ModelClass.Instance, and the project method merges into an existing file
 * instead of starting fresh.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using System.ServiceModel;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Serialization;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using System.Xml.Serialization;
using QuareTix.PV.Serialization1;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.Common;
using System.Globalization;



namespace QuareTix.PV.Main.Visual3D
{
    /// <summary>
    /// Holds no state of its own: every input comes from parameters, ModelClass.Instance or
    /// ConfigInfo paths, so the methods can be called in any order and each rewrites only its own
    /// file.
    /// </summary>
    public static class Visu3DXmlWriter
    {
        /// <summary>
        /// fuer Modulinformationen, z.B. PV-Zellenanzahl, eigene Maße... (in Palette enthalten)
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void ModuleToVisu3D(Products_PVModule pvModule)
        {
            try
            {
                // The tree nests as VerschDatenGesamt, Szene, a single ZeichenObjekt, SpezifDaten,
                // BezugsFlaechenObjekt and finally Modul; every link must be set or that level is
                // missing from the XML.
                VerschDatenGesamt verschDatenGesamt = new VerschDatenGesamt();
                VerschDatenGesamtSzene verschDatenSzene = new VerschDatenGesamtSzene();
                verschDatenGesamt.Szene = verschDatenSzene;
                ZeichenObjektType zeichenObjekt = new ZeichenObjektType();
                verschDatenSzene.ZeichenObjekt = new ZeichenObjektType[] { zeichenObjekt };
                ZeichenObjektTypeSpezifDaten spezifDaten = new ZeichenObjektTypeSpezifDaten();
                zeichenObjekt.SpezifDaten = spezifDaten;
                ZeichenObjektTypeSpezifDatenBezugsFlaechenObjekt bzgFlaechenobj = new ZeichenObjektTypeSpezifDatenBezugsFlaechenObjekt();
                // ItemElementName and Item form an XmlSerializer choice pair: the enum value picks
                // the element name for the object-typed Item, so the two must be set to matching
                // kinds.
                spezifDaten.ItemElementName = ItemChoiceType2.BezugsFlaechenObjekt;
                spezifDaten.Item = bzgFlaechenobj;
                ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektModul pvModuleXml = new ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektModul();
                bzgFlaechenobj.ItemElementName = ItemChoiceType1.Modul;
                bzgFlaechenobj.Item = pvModuleXml;
                StandardDatenType stdDaten = new StandardDatenType();
                zeichenObjekt.StandardDaten = stdDaten;
                
                //Bezeichnung bzw. Produktname
                stdDaten.Bezeichnung = pvModule.Company.Name + " " + pvModule.Name + " " + pvModule.SpecifiedOutputPower + " W";
                
                //Position innerhalb der Anlage -> in Visu3D nicht beruecksichtigt
                Vektor2DType winkel = new Vektor2DType()
                {
                    X = Math.PI.ToInvString(),
                    Y = Math.PI.ToInvString()
                };
                // Both angle components are set to PI and written as strings.
                stdDaten.Item = winkel;

                // The shorter side always becomes the width and the longer side the height,
                // whichever way round Width and Height were entered. For example, Width 1650 and
                // Height 992 give BreiteR "0.992" and Hoehe "1.65".
                double width, length;

                //Skalierung
                width = Math.Min((double)pvModule.Width, (double)pvModule.Height);
                length = Math.Max((double)pvModule.Width, (double)pvModule.Height);

                AbmessungenType dimensionEbeneR = new AbmessungenType()
                {
                    BreiteR = (width / 1000.0).ToInvString(),
                };

                // The null check comes before the cast, because casting a null nullable value
                // throws. A positive depth is converted from mm to m, so 40 gives "0.04"; null,
                // zero or negative depth gets the fixed "0.1016".
                if((pvModule.DepthOfPanel!=null)&&((double)pvModule.DepthOfPanel > 0))
                     dimensionEbeneR.TiefeR = (pvModule.DepthOfPanel / 1000.0).ToInvString();
                else dimensionEbeneR.TiefeR = "0.1016";

                // The second scaling level reuses the width and depth strings of the first level
                // and adds the height from the longer side; the first level carries no height.
                AbmessungenType dimensionEbeneUmR = new AbmessungenType()
                {
                    BreiteR = dimensionEbeneR.BreiteR,
                    TiefeR = dimensionEbeneR.TiefeR,
                    Hoehe=(length/1000.0).ToInvString()
                };

                stdDaten.ZweifacheSkalierung = new ZweifacheSkalierungType()
                {
                    Ebene1 = dimensionEbeneR,
                    Ebene2 = dimensionEbeneUmR
                };

                //ID im XML muss die Form {xxxxxxxx-xxxx-xxxx-xxxx-xxxxxxxxxxxx} haben
                pvModuleXml.Modultyp_GUID_XML = "{" + pvModule.ID.ToString().ToUpper() + "}";

                // Einbau is always written as "false" for a library module.
                pvModuleXml.Einbau = "false"; //visuelle Darstellung ist uninteressant, da nur in der Bibliothek enthalten
                
                // A null or zero frame width gets the 0.005 m default; any other value is
                // converted from millimetres to metres.
                if ((pvModule.WidthOfFrame!=null)&&((double)pvModule.WidthOfFrame != 0))
                    pvModuleXml.RahmenBreite = (pvModule.WidthOfFrame / 1000).ToInvString();
                else 
                    pvModuleXml.RahmenBreite = "0.005";

                // Nominal power and MPP voltage and current are copied without unit conversion,
                // unlike the lengths above.
                pvModuleXml.NennLeistung = pvModule.SpecifiedOutputPower.ToInvString();
                pvModuleXml.MppSpannung = pvModule.MPP_Voltage.ToInvString();
                pvModuleXml.MppStrom = pvModule.MPP_Current.ToInvString();

                // zuerst IDs aus Visu3D zuordnen, falls nicht möglich werden die Zellenanzahl und Zellenart direkt aus der PVModule-DB übernommen
                int? cellTypeId = QuareTix.PV.Contracts.Model.PVCellTypNames.GetIdForCellTypeGuid(pvModule.PV_CellType.ID);
                // cellTypeId is an int?, so a null result compares false here, just like any
                // negative id. Both cases write "102".
                if (cellTypeId > -1)
                    pvModuleXml.ZellArt = ((int)cellTypeId).ToString(CultureInfo.InvariantCulture);
                else
                {
                    //Zelltyp kann z.Zt nicht zugeordnet werden, Zelltyp auf "Sonstige" setzen
                    pvModuleXml.ZellArt = "102";
                }

                // The per-type default cell count is used only when CellCount is null or at most
                // 0; any positive count is written unchanged.
                if ((pvModule.CellCount==null)||((int)pvModule.CellCount <=0))
                {
                    //Keine Angabe zur Anzahl der Zellen
                    //Zellanzahl aus Zellentypregistry ableiten

                    switch (cellTypeId)
                    {
                        // Only ids 0 to 11 have a case. A null id, a negative id or any id above
                        // 11 matches none, so AnzZellen stays unset whenever CellCount is also
                        // missing.
                        case 0: //Kristallines Silizium - Mono
                           pvModuleXml.AnzZellen = "72";
                           break;
                        case 1: //Kristallines Silizium - Poly
                            pvModuleXml.AnzZellen = "60";
                            break;
                        case 2: //Dünnschicht
                           pvModuleXml.AnzZellen = "12";
                           break;
                        case 3://CIGS
                            pvModuleXml.AnzZellen = "12";
                           break;
                        case 4://CIS
                            pvModuleXml.AnzZellen = "30";
                           break;
                        case 5://CdTe
                            pvModuleXml.AnzZellen = "27";
                           break;
                        case 6://Amorph
                            pvModuleXml.AnzZellen = "24";
                           break;
                        case 7://Amorph/Mikromorph
                            pvModuleXml.AnzZellen = "12";
                           break;
                        case 8://Mikromorph
                            pvModuleXml.AnzZellen = "16";
                           break;
                        case 9://III-V
                            pvModuleXml.AnzZellen = "50";
                           break;
                        case 10://Farbstoff
                            pvModuleXml.AnzZellen = "5";
                           break;
                        case 11://Sonstige
                            pvModuleXml.AnzZellen = "12";
                           break;                        
                    }
                } else
                    pvModuleXml.AnzZellen = pvModule.CellCount.ToString(); 

                // Hersteller repeats the company name that already starts Bezeichnung.
                pvModuleXml.Hersteller = pvModule.Company.Name;
                // Weight is passed through ToInvString without conversion.
                pvModuleXml.Gewicht = pvModule.Weight.ToInvString();

                // Overwrites the module temp file on every call, so only the last module written
                // is present.
                XmlSerialize<VerschDatenGesamt>(verschDatenGesamt, ConfigInfo.Visu3DTempModulPath);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Replaces input.xml.Verschaltung completely, writes the whole input.xml, and returns true
        /// only when at least one PvSystem was written. An empty vsListe still writes a file, with
        /// an empty TeilAnlage array.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static bool VerschaltungToVisu3D(InputToVerschaltungDTO input)
        {
            int vsCount = input.vsListe.Count;

            //falls noch keine WRs vorhanden, wird eine leere Liste ausgegeben
            input.xml.Verschaltung = new VerschaltungType() { TeilAnlage = new VerschaltungTypeTeilAnlage[vsCount] };

            for (int vsNr = 0; vsNr < vsCount; vsNr++)
            {
                PvSystem vs = input.vsListe[vsNr];
                input.xml.Verschaltung.TeilAnlage[vsNr] =
                    new VerschaltungTypeTeilAnlage() { AllgDaten = new ElektrStrangType() };
                VerschaltungTypeTeilAnlage vsXml = input.xml.Verschaltung.TeilAnlage[vsNr];

                // For a system whose inverter is not plant-wide, the GUID below is taken from
                // connectedAreas[0], so such a system needs at least one connected area.
                ModuleAreaList connectedAreas = input.areaList.AreaList(vs.ConnectedModulAreaIDs);
                vsXml.AllgDaten.Bezeichnung_XML = connectedAreas.Bezeichnung;

                //Flaeche mit GUID, wenn nicht Anlagenweit
                if (!vs.IsAnlagenWr)
                    vsXml.AllgDaten.GUID_XML = "{" + connectedAreas[0].ModulfeldId.ToString().ToUpper() + "}";
                // Convert.ToInt32 turns the flag into "1" or "0" rather than "true" or "false".
                vsXml.AllgDaten.Flag_IstAnlWR = Convert.ToInt32(vs.IsAnlagenWr).ToInvString();

                // The array is sized by GesAnzahl, but the loop below writes one entry per unit of
                // Haeufigkeit across all WrObj. A larger total runs past the end of the array; a
                // smaller total leaves trailing null entries.
                vsXml.WechselRichter = new VerschaltungTypeTeilAnlageWechselRichter[vs.GesAnzahl];
                int wrXmlNr = 0;
                foreach (WrObj wr in vs)
                {
                    // Each copy of an inverter type becomes its own XML entry with the same name,
                    // GUID and MPP layout. For example, Haeufigkeit 3 gives three identical
                    // entries.
                    for (int i = 0; i < wr.Haeufigkeit; i++)
                    {
                        vsXml.WechselRichter[wrXmlNr] =
                            new VerschaltungTypeTeilAnlageWechselRichter() { AllgDaten = new ElektrStrangType() };
                        VerschaltungTypeTeilAnlageWechselRichter wrXml = vsXml.WechselRichter[wrXmlNr];

                        wrXml.AllgDaten.Bezeichnung_XML = wr.Inverter.Company + " " + wr.Inverter.Name;
                        // Unlike the area GUIDs, the inverter Id is written as plain ToString,
                        // without braces or upper-casing.
                        wrXml.AllgDaten.GUID_XML = wr.Inverter.Id.ToString();

                        // One tracker element is created per MppListe entry, even when that
                        // tracker has no strings.
                        wrXml.MPP_Tracker = new VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker[wr.MppListe.Count];

                        for (int mppNummer = 0; mppNummer < wr.MppListe.Count; mppNummer++)
                        {
                            MPPTracker mpp = wr.MppListe[mppNummer];
                            wrXml.MPP_Tracker[mppNummer] =
                                new VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker() { AllgDaten = new ElektrStrangType() };
                            VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker mppXml = wrXml.MPP_Tracker[mppNummer];
                            // The tracker number is taken from BezugsText.
                            mppXml.AllgDaten.Nummer = mpp.BezugsText;

                            //Flaeche bei Anlagenwr zuordnen
                            if (vs.IsAnlagenWr)
                                mppXml.AllgDaten.GUID_XML = "{" + mpp.ModuleAreaID.ToString().ToUpper() + "}";

                            //Wenn keine Strings für diesen MPP-Eingang vorhanden sind, weitermachen
                            if (mpp.NumberInSeries == 0)
                                continue;

                            // Strings times NumberInSeries module elements are created. For
                            // example, 2 strings of 10 modules give two Strang entries with 10
                            // Modul each. A tracker skipped above keeps a null Strang.
                            mppXml.Strang = new VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang[mpp.Strings];

                            for (int strangNr = 0; strangNr < mpp.Strings; strangNr++)
                            {
                                mppXml.Strang[strangNr] =
                                    new VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang()
                                    { Modul = new ModulType[mpp.NumberInSeries] };
                                for (int strangModNr = 0; strangModNr < mpp.NumberInSeries; strangModNr++)
                                {
                                    mppXml.Strang[strangNr].Modul[strangModNr] = new ModulType();
                                    mppXml.Strang[strangNr].Modul[strangModNr].Zugehoerigkeit = new ModulTypeZugehoerigkeit();
                                    mppXml.Strang[strangNr].Modul[strangModNr].Zugehoerigkeit.GUID_Modul = //dummy guid
                                        "{c3f4e22b-2266-aafc-1540-dc14ab169a50}";
                                }
                            }
                        }
                        // wrXmlNr runs across all inverter types of this system, not per type, so
                        // entries from different WrObj follow each other in one array.
                        wrXmlNr++;
                    }
                }


            }
            // Serializes the whole input.xml, including whatever the caller put there besides
            // Verschaltung, to the module-area import path.
            XmlSerialize<Modulverschaltung_PVSol>(input.xml, ConfigInfo.Visu3DImportModulflaechen);
            // Returns whether any system existed, not whether any inverter was written.
            return vsCount > 0;
        }

        /// <summary>
        /// horizon360 must hold at least 360 entries. They are read by position through Values[i],
        /// so the sorted key order decides which azimuth each index gets.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void HorizonToVisu3D(SortedList<double, double> horizon360)
        {
            try
            {
                VerschDatenGesamt verschDatenGesamt = new VerschDatenGesamt();
                VerschDatenGesamtSzene verschDatenSzene = new VerschDatenGesamtSzene();
                verschDatenGesamt.Szene = verschDatenSzene;
                ZeichenObjektType zeichenObjekt = new ZeichenObjektType();
                verschDatenSzene.ZeichenObjekt = new ZeichenObjektType[] { zeichenObjekt };
                ZeichenObjektTypeSpezifDaten spezifDaten = new ZeichenObjektTypeSpezifDaten();
                zeichenObjekt.SpezifDaten = spezifDaten;
                HorizontType hori = new HorizontType();
                spezifDaten.ItemElementName = ItemChoiceType2.HorizontLinie;
                spezifDaten.Item = hori;

                //Horizontlinie - hinterhergerechneter Horizont
                hori.Liste_HoGradAufAzm = new Liste_HoGradAufAzmType[360];

                for (int i = 0; i < 360; i++)
                {
                    // Converts radians to degrees. For example, PI/18 gives 10.
                    double grad = (horizon360.Values[i] / Math.PI) * 180;
                    hori.Liste_HoGradAufAzm[i] = new Liste_HoGradAufAzmType();
                    hori.Liste_HoGradAufAzm[i].HoGrad = grad.ToString(CultureInfo.InvariantCulture);
                }

                //Digitalisierter Horizont
                hori.HorDat = new Liste_HoGradAufAzmType[360];
                // The second list comes from HorizonPoints, keyed by whole-degree azimuth 0 to
                // 359, and not from the horizon360 argument.
                for (int i = 0; i < 360; i++)
                {
                    hori.HorDat[i] = new Liste_HoGradAufAzmType();
                    int elevation;
                    if (ModelClass.Instance.PVModule.Visu3DHorizon.HorizonPoints.TryGetValue(i, out elevation))
                    {
                        hori.HorDat[i].HoGrad = elevation.ToString(CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        // Azimuths without a digitised point are written as -1, so HorDat always
                        // has exactly 360 entries.
                        hori.HorDat[i].HoGrad = (-1).ToString(CultureInfo.InvariantCulture);
                    }
                }

                // Writes to the horizon temp path, separate from the module temp path, so the two
                // files do not overwrite each other.
                XmlSerialize<VerschDatenGesamt>(verschDatenGesamt, ConfigInfo.Visu3DTempHorizonPath);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Reads, updates and writes back the project file, so any elements not touched here, such
        /// as the shading section, survive between calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void ProjectDataToVisu3D()
        {
            try
            {
                // Creates the directory before the file is written; the other methods do not
                // create it.
                if (!Directory.Exists(ConfigInfo.Visu3DDir))
                {
                    Directory.CreateDirectory(ConfigInfo.Visu3DDir);
                }
                // Reading the existing file keeps data the 3D side has stored there; without a
                // file, a new empty object is used.
                ProjektDaten_XML projDaten = File.Exists(ConfigInfo.Visu3DProjDatenPath) ? Visual3DXmlReader.ReadXml<ProjektDaten_XML>(ConfigInfo.Visu3DProjDatenPath) : new ProjektDaten_XML();

                QuareTix.PV.Main.Meteo.MeteoModel meteoModel = ModelClass.Instance.Meteo;
                ProjektDaten_XMLProj_DatenAllg projDatenAllg;
                ProjektDaten_XMLProj_DatenAllgStandort projStandort;
                // When Proj_DatenAllg exists, its Standort is reused as is, so an existing
                // Proj_DatenAllg must also contain a Standort for the assignments below to work.
                if (projDaten.Proj_DatenAllg == null)
                {
                    projDatenAllg = new ProjektDaten_XMLProj_DatenAllg();
                    projStandort = new ProjektDaten_XMLProj_DatenAllgStandort();
                    projDaten.Proj_DatenAllg = projDatenAllg;
                    projDatenAllg.Standort = projStandort;
                }
                else
                {
                    projDatenAllg = projDaten.Proj_DatenAllg;
                    projStandort = projDatenAllg.Standort;
                }

                projDatenAllg.Proj_Bezeichnung = ModelClass.Instance.ProjectData.Projekttitel.Value;
                projDatenAllg.Proj_Nr = ModelClass.Instance.ProjectData.Projektnummer.Value;

                projStandort.Name = meteoModel.MeteoName;
                // Latitude and longitude are written in radians, as stored in GeometricData, with
                // no conversion to degrees.
                projStandort.BreitenGrad = meteoModel.GeometricData.BreitengradInRad.ToInvString();
                projStandort.LaengenGrad = meteoModel.GeometricData.LaengengradInRad.ToInvString();

                // wenn neue Meteodaten zur Simualtion ausgewählt werden, sollte der Wert für "SimDurchgefuehrt"
                // auf false gesetzt werden, damit 3D neu simuliert
                if ((projDaten.Abschattung != null) && Visual3DController.NewMeteo)
                {
                    // Only an existing shading section is reset. Visual3DController.NewMeteo is
                    // only read here; this method never clears it.
                    projDaten.Abschattung.SimDurchgefuehrt = "false";
                }

                // Einheiten is rebuilt on every call, so any unit data from the file read above is
                // discarded.
                ProjektDaten_XMLEinheiten einheiten = new ProjektDaten_XMLEinheiten();
                projDaten.Einheiten = einheiten;

                // Only three unit systems are mapped; any other value leaves EinheitenSystem null.
                switch (UnitSystems.CurrentSystem)
                {
                    case UnitEnum.PVexpress:
                        einheiten.EinheitenSystem = "System1";
                        break;
                    case UnitEnum.US:
                        einheiten.EinheitenSystem = "System2";
                        break;
                    case UnitEnum.USmetric:
                        einheiten.EinheitenSystem = "System3";
                        break;
                }


                // Writes back to the same path that was read above, replacing the previous file.
                XmlSerialize<ProjektDaten_XML>(projDaten, ConfigInfo.Visu3DProjDatenPath);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }




        /// <summary>
        /// T sets the type passed to XmlSerializer, while the object is passed untyped; a
        /// mismatched runtime type makes Serialize throw.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static void XmlSerialize<T>(
            object oObject, string path)
        {
            // StreamWriter truncates or creates the file. The using block closes it even when
            // Serialize throws, which can leave a partly written file.
            using (TextWriter file = new StreamWriter(path))
            {
                XmlSerializer xmlSerialize = new XmlSerializer(typeof(T));
                xmlSerialize.Serialize(file, oObject);
            }
        }
    }
}
