/*
 * Holds the fixed texts of the PV simulation: mostly German captions of plant and component
 * parameters, names of ports and variables, labels of numbered energy stages, and string arrays
 * that name component types. The class has no methods, and no field reads another. Their
 * initializers have run before any field is read, so the order in which fields are first touched
 * does not matter. Field name prefixes (pn_, var_, port_, sv_) sort the texts into groups, and the
 * string arrays sit between the pn_ and var_ groups. A value counts only as its exact text: equal
 * texts under two names compare equal, and changing one letter, space or case makes a different
 * string.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    /// <summary>
    /// Every member is a public static field of type string or string[] with a literal initial
    /// value, so there is nothing to construct and nothing to call. Before adding a text, check it
    /// against the existing values, since several already share or nearly share text, as the notes
    /// below point out.
    /// </summary>
    public static class SimDict
    {
        /// <summary>
        /// These three hold bare German nouns with no unit and no prefix, unlike the pn_ captions
        /// that follow. They name a plant ("Anlage"), a component ("Komponente") and a parameter,
        /// which is the same word in both languages.
        /// </summary>
        public static string Plant = "Anlage";
        public static string Component = "Komponente";
        public static string Parameter = "Parameter";

        /// <summary>
        /// From here on, the pn_ texts are captions. Where a caption ends in parentheses, these
        /// hold its unit or range, such as "(%)" for percent, "(°)" for degrees, "(W/m²)" for
        /// irradiance and "(0-1)" for a fraction. The unit is part of the text, so changing a unit
        /// means changing the caption string.
        /// </summary>
        public static string pn_VerschattungProzent = "Verschattung (%)";
        public static string pn_HorizontWinkel = "Horizont Winkel (°)";
        public static string pn_HoehenWinkel = "Höhenwinkel (°)";
        public static string pn_VerschattungsDiffuseOnly = "Verschattung nur diffus (%)";
        public static string pn_VerlusteSpektrumsAbweichung = "Verluste wegen Spektrumsabweichung (%)";
        /// <summary>
        /// The parentheses here are empty, so this caption names no unit; no other pn_ text
        /// consists of nothing but "()".
        /// </summary>
        public static string pn_Wert = "()";
        public static string pn_BreitenGrad = "Breitengrad (°)";
        public static string pn_LaengenGrad = "Längengrad (°)";
        /// <summary>
        /// The parentheses state the zone as an offset added to UTC, so a zone one hour ahead of
        /// UTC is given as 1 under this caption.
        /// </summary>
        public static string pn_ZeitZone = "Zeitzone (UTC+...)";
        public static string pn_Einstrahlung = "Einstrahlung (W/m²)";
        public static string pn_Temperatur = "Temperatur (°C)";
        /// <summary>
        /// The parentheses hold a format hint instead of a unit. It is written with the
        /// day-and-month pattern "dd.MM." and '/' separators, and after ';' it notes that '*' means
        /// repeat ("wiederholen"). All of these characters belong to the caption text.
        /// </summary>
        public static string pn_ZeitReihe = "Zeitreihe (h/dd.MM./hh; *=wiederholen)";
        /// <summary>
        /// Both shading-degree captions take a fraction from 0 to 1, while pn_AbschattungDiffus and
        /// pn_VerschattungProzent take percent. The same share is therefore 0.25 under these two
        /// and 25 under those.
        /// </summary>
        public static string pn_AbschattungsgradHorizontal = "Abschattungsgrad horizontal (0-1)";
        public static string pn_AbschattungsgradVertikal = "Abschattungsgrad vertikal (0-1)";
        public static string pn_AbschattungDiffus = "Abschattung diffus (%)";
        /// <summary>
        /// The "(e)" lets this caption cover one or more consumers, in watts. pn_Verbrauch further
        /// down is the per-consumer caption, also in watts, and its text differs from this one.
        /// </summary>
        public static string pn_VerbrauchVerbraucher = "Verbrauch(e) (Watt)";
        public static string pn_ArtNachfuehrung = "Automatische Nachführung";
        /// <summary>
        /// These two captions carry their reference point in the parentheses: the tilt angle is 0
        /// at "oben" (top), and the orientation is 180 at "Süden" (south). A south-facing array is
        /// therefore entered as 180 under pn_Ausrichtung.
        /// </summary>
        public static string pn_Aufstellwinkel = "Aufstellwinkel (°, 0 oben)";
        public static string pn_Ausrichtung = "Ausrichtung (°, 180 Süden)";
        public static string pn_Albedo = "Albedo";
        /// <summary>
        /// Name of the voltage result of a component and the ID attribute of a cosmetics node.
        /// </summary>
        public static string U = "U";
        /// <summary>
        /// ID and pn_ID hold the same text, "ID", and U holds the same text as port_U. Each pair
        /// compares equal as strings, so the two names in a pair are interchangeable wherever the
        /// value is compared.
        /// </summary>
        public static string ID = "ID";
        public static string pn_ID ="ID";
        /// <summary>
        /// The added "(für Bilanz)" keeps these two captions apart from the plain "ID" of pn_ID.
        /// The second one's text refers to a reference PV module ID in the same setting.
        /// </summary>
        public static string pn_ID_Bilanz = "ID (für Bilanz)";
        public static string pn_RefModID_Bilanz = "RefPVModulID (für Bilanz)";
        public static string pn_WinkelK = "Winkelmodifikator";
        public static string pn_NetzSpannung = "Netzspannung";
        public static string pn_NetzGesamtVerluste = "Gesamte Netzverluste (%)";
        public static string pn_Verschaltung = "Verschaltung";
        public static string pn_Wechselrichter = "Wechselrichter";

        /// <summary>
        /// Most captions from here to the STC and TL group are bare symbols or words with no unit
        /// in parentheses. pn_P_Nacht is the only one in this stretch given in watts, and
        /// pn_Auslastung_x the only one with a range.
        /// </summary>
        public static string pn_P_DC_Nenn = "P_DC_nenn";
        public static string pn_P_DC_Start = "P_DC_Start";
        public static string pn_P_DC_Max = "P_DCmax";
        public static string pn_I_DC_max = "I_DCmax";
        /// <summary>
        /// The parentheses here hold a state, "Standby", not a unit, so the caption says nothing
        /// about its scale.
        /// </summary>
        public static string pn_P_StandBy = "Ausgeschaltet (Standby)";
        public static string pn_P_OhneLast = "P_ohneLast";
        public static string pn_P_Nacht = "Nachtverbrauch (W)";
        /// <summary>
        /// pn_WK_y and pn_WK_Kenn hold the identical text "Wiki-Wirkungsgradkennlinie", so the two
        /// values compare equal and can't be told apart by their text.
        /// </summary>
        public static string pn_WK_y = "Wiki-Wirkungsgradkennlinie";
        /// <summary>
        /// The value is the ratio of AC output to nominal AC power in the range 0 to 1, so half
        /// load is 0.5. The _x and _y name endings pair it with pn_WK_y, in the same way as
        /// pn_battSys_PzuPnenn_x with pn_battSys_EtaACDC_y and pn_I_x with pn_C_y.
        /// </summary>
        public static string pn_Auslastung_x = "Auslastung_Pac/P_AC_nenn (0..1)";
        public static string pn_RkabelAC = "Widerstand AC-Kabel";
        public static string pn_Verlust_KabelGesamt = "Verlust Kabel gesamt";
        public static string pn_S_AC_max = "S_AC_max";
        public static string pn_CosPhi = "Cos Phi";
        public static string pn_AbregelungsFaktor = "Abregelungsfaktor PmaxAC";
        public static string pn_MPPTracker = "MP Tracker";
        public static string pn_WRcheck = "WRcheck";
        public static string pn_Uwr_min = "Uwr_min";
        public static string pn_Uwr_max = "Uwr_max";
        public static string pn_Leistungsoptimierer = "Leistungsoptimierer";
        public static string pn_AbweichungNennwirkungsgrad = "Abweichung Nennwirkungsgrad";
        public static string pn_U_DC_Nenn = "DC-Nennspannung";
        public static string pn_ETA_Mpp_20 = "Wirkungsgrad EtaMpp 20%";
        public static string pn_ETA_Mpp_100 = "Wirkungsgrad EtaMpp 100%";
        public static string pn_WK_Kenn = "Wiki-Wirkungsgradkennlinie";
        /// <summary>
        /// The STC and TL captions name the same four quantities: I0, U0, Impp and Umpp. The STC
        /// texts join the suffix with a hyphen ("I0-STC") and the TL texts with an underscore
        /// ("I0_TL"), so the two groups don't share a separator, and only the TL group adds G_TL.
        /// </summary>
        public static string pn_I0_STC ="I0-STC";
        public static string pn_U0_STC = "U0-STC";
        public static string pn_Impp_STC = "Impp-STC";
        public static string pn_Umpp_STC = "Umpp-STC";
        public static string pn_mTmodul ="m_Tmodul";
        public static string pn_G_TL ="G_TL";
        public static string pn_I0_TL ="I0_TL";
        public static string pn_U0_TL ="U0_TL";
        public static string pn_Umpp_TL ="Umpp_TL";
        public static string pn_Impp_TL ="Impp_TL";

        /// <summary>
        /// The 2D_ captions keep the prefix in the text, and each value equals its field name
        /// without "pn_". For example, pn_2D_Rs holds "2D_Rs". The same rule holds for the dU_dT
        /// group, the Area group and the battSys_ group below.
        /// </summary>
        public static string pn_2D_E_gap = "2D_E_gap";
        public static string pn_2D_C1 = "2D_C1";
        public static string pn_2D_C2 = "2D_C2";

        public static string pn_2D_M1 = "2D_M1";
        public static string pn_2D_M2 = "2D_M2";

        public static string pn_2D_CS1 = "2D_CS1";
        public static string pn_2D_CS2 = "2D_CS2";

        public static string pn_2D_Rs = "2D_Rs";
        public static string pn_2D_Rp = "2D_Rp";
        public static string pn_2D_Iph = "2D_Iph";

        public static string pn_2D_NrOfStrings = "2D_NrOfStrings";

        public static string pn_dU_dT = "dU_dT";
        public static string pn_dI_dT = "dI_dT";
        public static string pn_dEta_dT = "dEta_dT";

        public static string pn_Area = "Area";
        public static string pn_NoOfDiodes = "NoOfDiodes";
        public static string pn_CellTypeID = "CellTypeID";
        public static string pn_StringOrientation = "StringOrientation";
        public static string pn_NrOfCells = "NrOfCells";

        /// <summary>
        /// Here caption and field name diverge: pn_einbau holds "Montageart",
        /// pn_Herstellerabweichung holds "Spezifikationsabweichung", and pn_Straenge holds the
        /// English "Strings". Searching the texts for the field name therefore won't find these
        /// values.
        /// </summary>
        public static string pn_einbau = "Montageart";
        public static string pn_Herstellerabweichung = "Spezifikationsabweichung";
        public static string pn_ThermMod = "ThermMod";
        public static string pn_Straenge  = "Strings";
        public static string pn_LeistungsOptimiererInfo = "Leistungsoptimierer Info";

        /// <summary>
        /// These two cable resistance captions have no unit, and, unlike pn_RkabelAC, which is
        /// worded in German, they are written as symbols.
        /// </summary>
        public static string pn_RkabelDC = "R_kabelDC";
        public static string pn_Rstrang = "Rstrang";

        /// <summary>
        /// pn_Ref holds "Pv-Modul" with a lowercase v. This differs from the "PV-Feld" spelling
        /// next to it and from "RefPVModul" at index 0 of the RefPVModul array.
        /// </summary>
        public static string pn_Ref = "Pv-Modul";
        public static string pn_PVFeld = "PV-Feld";

        public static string pn_Strang = "Strang";

        public static string pn_CalculateTemperature = "Temperatur-Berechnungsmodell";
        public static string pn_Ver_Herstellerangaben = "Ver_Herstellerangaben (%)";
        public static string pn_Ver_Dioden = "Ver_Dioden (%)";
        public static string pn_Ver_Verschmutzung = "Ver_Verschmutzung (%)";

        public static string pn_UntereSchwelle = "Untere Schwelle";
        public static string pn_ObereSchwelle = "Obere Schwelle";

        /// <summary>
        /// The generator captions use different units in their texts: loads and currents in amperes
        /// "(A)", nominal power in kilowatts "(kW)", and cable losses in absolute watts. A nominal
        /// value of 2 under pn_Pnenn is therefore the same power as 2000 under pn_Kabelverluste.
        /// </summary>
        public static string pn_GeneratorVorhanden = "Generator vorhanden";
        public static string pn_Gen_Last = "Generatorlast (A)";
        public static string pn_Gen_Last_obere = "Obere Generatorlast(A)";
        public static string pn_Gen_Last_untere = "Untere Generatorlast(A)";
        public static string pn_Igen = "I_gen";
        public static string pn_Imax_AC = "Imax AC (A)";
        public static string pn_Pnenn = "P_nenn (kW)";
        public static string pn_Kabelverluste = "Kabelverluste W (absolut)";
        public static string pn_Verbrauch = "Verbrauch pro Verbraucher (Watt)";
        public static string pn_Auslastung = "Auslastung (%)";
        public static string pn_AnzahlPhasen = "Anzahl Phasen";

        /// <summary>
        /// The battery layout captions count cells and batteries in series and in parallel, and
        /// give charge and discharge efficiency in percent. The pn_batt_ group further down repeats
        /// the series and parallel counts in other wording ("Anzahl Batterien in Reihe" against
        /// "Batterien in Reihe"), so the texts differ.
        /// </summary>
        public static string pn_ReihenZellen = "Zellen in Reihe";
        public static string pn_ReihenBatterien = "Batterien in Reihe";
        public static string pn_ParallelBatterien = "Batterien parallel";
        public static string pn_LadeWK = "LadeWK (%)";
        public static string pn_EntladeWK = "EntladeWK (%)";

        /// <summary>
        /// Holds the same text as pn_batt_Selbstentladung, self-discharge in percent per month, so
        /// the two values compare equal.
        /// </summary>
        public static string pn_Selbstentladung = "Selbstentladung (%/Monat)";
        public static string pn_C_y = "Kapazität bei entsprechender Stromrate C(A)";
        public static string pn_I_x = "Strom bei entsprechender Stromrate C(A)";
        public static string pn_U0_nenn = "U0-nenn";
        public static string pn_Ri_nenn = "Ri-nenn";
        public static string pn_h = "h";
        public static string pn_Cm = "Cm";
        public static string pn_m = "m";
        public static string pn_Bauart = "Bauart";
        public static string pn_Hoehe = "Höhe (cm + 6%)";
        public static string pn_Laenge = "Länge (cm + 6%)";
        public static string pn_Breite = "Breite (cm + 6%)";
        public static string pn_Zyklen = "Zyklen";
        public static string pn_AnzahlWR = "Anzahl WR";
        public static string pn_Imax = "Imax (A)";
        public static string pn_Imax30 = "Imax30 (A)";
        public static string pn_Erholungszeit = "Erholungszeit (min)";

        /// <summary>
        /// The charging captions come in three stages. Each stage has a time in minutes (T1L to
        /// T3L), a voltage (UL1 to UL3), and, further down, a minimum time, a maximum time and a
        /// SOC, all numbered 1 to 3. The float voltage stands outside this numbering, and the cycle
        /// captions exist only for stages 2 and 3.
        /// </summary>
        public static string pn_ILadeMax = "Ladestrom (A)";
        public static string pn_TLade1 = "Zeit in Ladestufe 1 T1L (min)";
        public static string pn_TLade2 = "Zeit in Ladestufe 2 T2L (min)";
        public static string pn_TLade3 = "Zeit in Ladestufe 3 T3L (min)";
        public static string pn_ULade1 = "Ladespannung in Stufe 1 UL1";
        public static string pn_ULade2 = "Ladespannung in Stufe 2 UL2";
        public static string pn_ULade3 = "Ladespannung in Stufe 3 UL3";
        public static string pn_ULadeFloat = "Ladespannung bei Float UL_float";
        public static string pn_Zyklus2 = "Zyklus bei Ladestufe 2 (Min)";
        public static string pn_Zyklus3 = "Zyklus bei Ladestufe 3 (Min)";
        public static string pn_T1Stufe1 = "Min Zeit in Ladestufe 1 T1L1";
        public static string pn_T2Stufe1 = "Max Zeit in Ladestufe 1 T2L1";
        public static string pn_SOCStufe1 = "SOC in Ladestufe 1";
        public static string pn_T1Stufe2 = "Min Zeit in Ladestufe 2 T1L2";
        public static string pn_T2Stufe2 = "Max Zeit in Ladestufe 2 T2L2";
        public static string pn_SOCStufe2 = "SOC in Ladestufe 2";
        public static string pn_T1Stufe3 = "Min Zeit in Ladestufe 3 T1L3";
        public static string pn_T2Stufe3 = "Max Zeit in Ladestufe 3 T2L3";
        public static string pn_SOCStufe3 = "SOC in Ladestufe 3";
        public static string pn_KpBatterie = "Energiemenge der Batterie ohne Gilbe";
        /// <summary>
        /// Every battSys_ caption equals its field name without "pn_", so pn_battSys_SocMin holds
        /// "battSys_SocMin". The SOC points run from the minimum through the float and boost starts
        /// to the boost, full and equal ends, and each of boost, full and equal also has its own
        /// charge time caption.
        /// </summary>
        public static string pn_battSys_P_entmax = "battSys_P_entmax";
        public static string pn_battSys_P_ladmax = "battSys_P_ladmax";
        public static string pn_battSys_P_Nenn = "battSys_P_Nenn";
        public static string pn_battSys_PzuPnenn_x = "battSys_PzuPnenn_x";
        public static string pn_battSys_EtaACDC_y = "battSys_EtaACDC_y";
        public static string pn_battSys_SocMin = "battSys_SocMin";
        public static string pn_battSys_SOCFloatStart = "battSys_SOCFloatStart";
        public static string pn_battSys_SOCBoostStart = "battSys_SOCBoostStart";
        public static string pn_battSys_SOCBoostEnd = "battSys_SOCBoostEnd";
        public static string pn_battSys_SOCFullEnd = "battSys_SOCFullEnd";
        public static string pn_battSys_SOCEqualEnd = "battSys_SOCEqualEnd";
        public static string pn_battSys_ZyklusFull = "battSys_ZyklusFull";
        public static string pn_battSys_ZyklusEqual = "battSys_ZyklusEqual";
        public static string pn_battSys_TLadeBoost = "battSys_TLadeBoost";
        public static string pn_battSys_TLadeFull = "battSys_TLadeFull";
        public static string pn_battSys_TLadeEqual = "battSys_TLadeEqual";


        /// <summary>
        /// These pn_batt_ captions count batteries and cells in series and in parallel. They also
        /// give nominal capacity in ampere hours, time in hours, internal resistance in ohms, and
        /// cycle counts at a depth of discharge, with DOD max in percent.
        /// </summary>
        public static string pn_batt_AnzahlBatterienSeriell = "Anzahl Batterien in Reihe";
        public static string pn_batt_AnzahlBatterienParallel = "Anzahl Batterien parallel";
        public static string pn_batt_CNenn = "C (Ah)";
        public static string pn_batt_C = "C";
        public static string pn_batt_t = "t (h)";
        public static string pn_batt_Ri = "Ri (Ohm)";
        public static string pn_batt_BauartId ="BauartId";
        public static string pn_batt_Selbstentladung = "Selbstentladung (%/Monat)";
        public static string pn_batt_ZyklenDOD = "Zyklen bei DOD";
        public static string pn_batt_ZyklenAnzahl = "Anzahl Zyklen";
        public static string pn_batt_DODmax = "DOD max (%)";
        public static string pn_batt_AnzahlZellenSeriell = "Anzahl Zellen in Reihe";
        public static string pn_batt_AllowTSR = "Batteriepflegemodus";
        /// <summary>
        /// A feed-in limiter caption placed among the battery captions. Its unit is kWp, unlike the
        /// plain kW of pn_Pnenn.
        /// </summary>
        public static string pn_EinspeiseAbregler_MaxLeistung = "Maximale Leistung (kWp)";
        public static string pn_batt_AnzahlZellenParallel = "Anzahl Zellen parallel";

        /// <summary>
        /// Each array from here to EinspeiseAbregler has three entries: index 0 a name, index 1 a
        /// path whose segments are joined by "-&gt;", and index 2 a short name. Index 0 and index 2
        /// often match but need not; MeteoName, for example, has "Wetter" at 0 and "Wetterdaten" at
        /// 2. Each field refers to a single array, so a write to one of its elements is seen
        /// through every use of that field.
        /// </summary>
        public static string[] MeteoName = new string[]{"Wetter","Daten->Wetterdaten","Wetterdaten"};
        /// <summary>
        /// VerschattungProzent and Verschattung share both the path "Einbau-&gt;Verschattung" and
        /// index 2 "Verschattung", so only index 0 ("Verschattung" against "Verschattung 3D") tells
        /// them apart. SonnenStand and VerschattungHorizont sit under the same path as well.
        /// </summary>
        public static string[] VerschattungProzent = new string[]{"Verschattung","Einbau->Verschattung","Verschattung"};
        public static string[] Verschattung = new string[] { "Verschattung 3D", "Einbau->Verschattung", "Verschattung" };
        public static string[] VerschattungHorizont = new string[] { "Verschattung durch Horizonterhebung", "Einbau->Verschattung", "Verschattung Horizont" };
        public static string[] SonnenStand = new string[]{"Sonnenstand","Einbau->Verschattung","Sonnenstand"};
        /// <summary>
        /// Index 0 "Horizontale Einstrahlung" and the last path segment "horizontale Einstrahlung"
        /// differ only in the case of the first letter. A case-sensitive comparison between them
        /// fails, while a case-insensitive one matches.
        /// </summary>
        public static string[] EHorizontal = new string[]{"Horizontale Einstrahlung","Einstrahlung->horizontale Einstrahlung","Horizontale Einstrahlung"};
        public static string[] Nachfuehrung = new string[]{"Nachführung","Einbau->Nachführung","Nachführung"};
        public static string[] EGeneigt = new string[]{"Einstrahlung in die Modulebene","Einstrahlung->Einstrahlung in die Modulebene","Einstrahlung in die Modulebene"};
        public static string[] Reflektion = new string[]{"Reflexionsverluste","Einstrahlung->Reflexionsverluste","Reflexionsverluste"};
        /// <summary>
        /// These four sit under "Technisch-&gt;", and each has the same text at index 0 and index
        /// 2.
        /// </summary>
        public static string[] AusgangGleichEingang = new string[]{"Ausgang=Eingang","Technisch->Ausgang=Eingang","Ausgang=Eingang"};
        public static string[] KonstanteT = new string[]{"Konstante Temperatur","Technisch->Konstante Temperatur","Konstante Temperatur"};
        public static string[] KonstanteG = new string[] { "Konstante Einstrahlung", "Technisch->Konstante Einstrahlung", "Konstante Einstrahlung" };
        public static string[] KonstanteU = new string[] { "Konstante Spannung", "Technisch->Konstante Spannung", "Konstante Spannung" };
        /// <summary>
        /// Index 0 reads "Soc Controler", while index 2 and the last path segment read
        /// "SOC_Batterie_Regelung", so the three entries use two different wordings.
        /// </summary>
        public static string[] SocControler = new string[] { "Soc Controler", "Batteriespeicher->SOC_Batterie_Regelung", "SOC_Batterie_Regelung" };
        /// <summary>
        /// Suffixes of the SOC controller names: the controllers for the load rejection of consumer
        /// 1 and 2 and for the generator start.
        /// </summary>
        public static string pn_LoadRejectionThreshold1 = " 1";
        /// <summary>
        /// The leading space keeps each suffix apart from the name it follows: appending " 2" to a
        /// name X gives "X 2", not "X2". The same holds for " Generator".
        /// </summary>
        public static string pn_LoadRejectionThreshold2 = " 2";
        public static string pn_GeneratorControlTime = " Generator";
        /// <summary>
        /// This path has three segments. The EnergieBilanzZone arrays below extend it by one more
        /// segment each.
        /// </summary>
        public static string[] EnergieBilanz = new string[] { "Energiebilanz", "Einstrahlung->3D->Energiebilanz", "Energiebilanz" };
        public static string[] Netz = new string[]{"Netz","Netz->Netz","Netz"};
        public static string[] Inselnetz = new string[] { "Inselnetz", "Netz->Inselnetz", "Inselnetz" };
        public static string[] Wechselrichter = new string[]{"Wechselrichter","Wechselrichter->Wechselrichter","Wechselrichter"};
        /// <summary>
        /// Cluster's path is identical to Wechselrichter's, "Wechselrichter-&gt;Wechselrichter",
        /// and ClusterV2 has the same index 2, "Cluster", as Cluster. In each of these pairs, one
        /// entry alone does not tell the two arrays apart.
        /// </summary>
        public static string[] Cluster = new string[]{"Cluster","Wechselrichter->Wechselrichter","Cluster"};
        public static string[] ClusterV2 = new string[]{"ClusterV2","Wechselrichter->ClusterV2","Cluster"};
        /// <summary>
        /// The MPP tracker name is spelled "MPP-Tracker" at indexes 0 and 2 and "MPPTracker" in the
        /// path, and the caption pn_MPPTracker reads "MP Tracker"; these are three distinct
        /// strings.
        /// </summary>
        public static string[] MPPTracker = new string[]{"MPP-Tracker","PVAnlage->MPPTracker","MPP-Tracker"};
        public static string[] Wechselrichterhochsetzsteller = new string[]{"Wechselrichterhochsetzsteller","Wechselrichter->Wechselrichterhochsetzsteller","Wechselrichterhochsetzsteller"};
        public static string[] PVGenerator = new string[]{"PVGenerator","PVAnlage->Generator","PVGenerator"};
        public static string[] Zusatzgenerator = new string[]{"Zusatzgenerator","Technisch->Generator->Zusatzgenerator","Zusatzgenerator"};
        public static string[] Verteiler = new string[]{"Verteiler","Technisch->Verbraucher->Verteiler","Verteiler"};
        public static string[] Verbraucher = new string[]{"Verbraucher","Technisch->Verbraucher","Verbraucher"};
        /// <summary>
        /// Index 0 reads "Verschaltungverteiler", without the "s" that the last path segment and
        /// index 2 have ("Verschaltungsverteiler").
        /// </summary>
        public static string[] Verschaltungverteiler = new string[]{"Verschaltungverteiler","Technisch->Verbraucher->Verschaltungsverteiler","Verschaltungsverteiler"};
        /// <summary>
        /// Index 0 "Batterie-EinSpeicher" differs from index 2 "BatterieEinspeicher" by a hyphen
        /// and the case of one letter. BleiBatterie and Batteriesystemsteuerung use the same text
        /// at index 0, index 2 and the last path segment.
        /// </summary>
        public static string[] Batterie = new string[]{"Batterie-EinSpeicher","Batteriespeicher->BatterieEinspeicher","BatterieEinspeicher"};
        public static string[] VerteilerNetzVerbraucher = new string[]{"Verteiler Netz Verbraucher","Netz->VerteilerNetzVerbraucher","VerteilerNetzVerbraucher"};
        public static string[] BleiBatterie = new string[]{"BleiBatterie","Batteriespeicher->BleiBatterie","BleiBatterie"};
        public static string[] Batteriesystemsteuerung = new string[]{"Batteriesystemsteuerung","Batteriespeicher->Batteriesystemsteuerung","Batteriesystemsteuerung"};
        /// <summary>
        /// Index 0 is English, "Feedin limiter", while the path and index 2 use
        /// "EinspeiseAbregler".
        /// </summary>
        public static string[] EinspeiseAbregler = new string[]{"Feedin limiter","PVAnlage->EinspeiseAbregler","EinspeiseAbregler"};

        /// <summary>
        /// The arrays from here on have only two entries, a name and a path, so reading index 2
        /// throws IndexOutOfRangeException. Their paths nest under "PVAnlage-&gt;PVFeld", and the
        /// reference module paths end in "RefPvModul" with a lowercase v, unlike "RefPVModul" at
        /// index 0.
        /// </summary>
        public static string[] RefPVModul = new string[]{"RefPVModul","PVAnlage->PVFeld->PVModul->RefPvModul"};
        public static string[] RefPVModul2D = new string[]{"RefPVModul_2D","PVAnlage->PVFeld->PVModul->RefPvModul2D"};
        public static string[] PVFeld = new string[]{"PVFeld","PVAnlage->PVFeld->PVFeld"};
        public static string[] PVModul = new string[]{"PVModul","PVAnlage->PVFeld->PVModul->PVModul"};
        public static string[] Leitung = new string[]{"Leitung","Wechselrichter->Leitung"};
        public static string[] AnschlussCluster = new string[]{"AnschlussCluster","Wechselrichter->AnschlussCluster"};
        public static string[] AnschlussHochsetzsteller = new string[]{"AnschlussHochsetzsteller","Wechselrichter->AnschlussHochsetzsteller"};
        /// <summary>
        /// Each zone path is EnergieBilanz[1], "Einstrahlung-&gt;3D-&gt;Energiebilanz", followed by
        /// "-&gt;" and the zone's own index 0. For example, this one ends in
        /// "-&gt;EnergieBilanzZoneMeteo".
        /// </summary>
        public static string[] EnergieBilanzZoneMeteo = new string[] { "EnergieBilanzZoneMeteo", "Einstrahlung->3D->Energiebilanz->EnergieBilanzZoneMeteo" };
        public static string[] EnergieBilanzZonePV = new string[] { "EnergieBilanzZonePV", "Einstrahlung->3D->Energiebilanz->EnergieBilanzZonePV" };
        public static string[] EnergieBilanzZoneWR = new string[] { "EnergieBilanzZoneWR", "Einstrahlung->3D->Energiebilanz->EnergieBilanzZoneWR" };
        /// <summary>
        /// Joins the numbers of wiring, inverter and tracker in the energy balance zone names
        /// ("0:1:2"), as the plant builder names the zones.
        /// </summary>
        public static string PV_Interconnections_Separator = ":";
        /// <summary>
        /// Unit mark appended to the captions of energy results.
        /// </summary>
        public static string EnergyLabelSI = "  [kWh]";

        /// <summary>
        /// var_SOC and var_Zyklenbelastung hold the same texts as port_SOC and
        /// port_Zyklenbelastung. A variable name and a port name of these two compare equal as
        /// strings.
        /// </summary>
        public static string var_Meldungen = "Meldungen";
        public static string var_LadestrategieLogger = "Ladestrategie";
        public static string var_SOC = "SOC";
        public static string var_SOH = "SOH";
        public static string var_Zyklenbelastung = "Zyklenbelastung";
        public static string var_Battschonbetrieb = "BattSchonbetrieb";
        public static string var_T = "T";

        /// <summary>
        /// In every port_ field, the text equals the field name without "port_". Most ports in this
        /// block come in Out/In pairs that differ only in that ending, such as hSonneOut and
        /// hSonneIn, while kt and EBruttoOut have no partner.
        /// </summary>
        public static string port_WertIn = "WertIn";
        public static string port_WertOut = "WertOut";
        public static string port_EOut = "EOut";
        public static string port_strahlungsEnergieOut = "strahlungsEnergieOut";
        public static string port_Ein = "Ein";
        public static string port_Tout = "Tout";
        public static string port_hSonneOut = "hSonneOut";
        public static string port_hSonneIn = "hSonneIn";
        public static string port_azimutSonneOut = "azimutSonneOut";
        public static string port_azimutSonneIn = "azimutSonneIn";
        public static string port_EextratOut = "EextratOut";
        public static string port_EextratIn = "EextratIn";
        public static string port_kt = "kt";
        public static string port_EdiffusHorizontalIn = "EdiffusHorizontalIn";
        public static string port_EdirektHorizontalIn = "EdirektHorizontalIn";
        public static string port_EdiffusOut = "EdiffusOut";
        public static string port_EdiffusIn = "EdiffusIn";
        public static string port_EdirektOut = "EdirektOut";
        public static string port_EdirektIn = "EdirektIn";
        public static string port_cosEinfalsWKollektorOut = "cosEinfalsWKollektorOut";
        public static string port_cosEinfalsWKollektorIn = "cosEinfalsWKollektorIn";
        public static string port_EIsotropOut = "EIsotropOut";
        public static string port_EIsotropIn = "EIsotropIn";
        public static string port_EAnIsotropOut = "EAnIsotropOut";
        public static string port_EAnIsotropIn = "EAnIsotropIn";
        public static string port_aufstellWKollektorOut = "aufstellWKollektorOut";
        public static string port_aufstellWKollektorIn = "aufstellWKollektorIn";
        public static string port_azimutKollektorOut = "azimutKollektorOut";
        public static string port_azimutKollektorIn = "azimutKollektorIn";
        public static string port_EBruttoOut = "EBruttoOut";
        public static string port_ENettoOut = "ENettoOut";

        /// <summary>
        /// The WR ports are one input, one output, three Everlust ports and a count of WR units.
        /// </summary>
        public static string port_WRInput = "WRInput";
        public static string port_WROutput = "WROutput";
        public static string port_WREverlustACKabel = "WREverlustACKabel";
        public static string port_WREverlustEtaAnpassung = "WREverlustEtaAnpassung";
        public static string port_WREverlustZusatzAbregelung = "WREverlustZusatzAbregelung";
        public static string port_WROutAnzahlWR = "WROutAnzahlWR";

        public static string port_InTumgebung = "InTumgebung";

        public static string port_einstrahlungNettoOut = "einstrahlungNettoOut";
        public static string port_einstrahlungIsotropOut = "einstrahlungIsotropOut";
        public static string port_strahlungsEnergieBruttoOut = "strahlungsEnergieBruttoOut";



        public static string port_Brennstoffverbrauch = "Brennstoffverbrauch";

        /// <summary>
        /// The part_ prefix belongs to the port text itself, so "part_G" and "OutG" are separate
        /// names that share no text rule.
        /// </summary>
        public static string port_part_G = "part_G";
        public static string port_part_einstrahlungDiffusIn = "part_einstrahlungDiffusIn";
        public static string port_OutG = "OutG";
        public static string port_part_U = "part_U";

        public static string port_Tmod = "Tmod";
        public static string port_E = "E";
        public static string port_U = "U";
        public static string port_I = "I";
        public static string port_OutUa = "OutUa";
        public static string port_InIa = "InIa";
        public static string port_InUa = "InUa";
        public static string port_InUb = "InUb";
        public static string port_OutIb = "OutIb";
        public static string port_OutI0 = "OutI0";
        public static string port_OutIwr = "OutIwr";
        public static string port_InU0 = "InU0";
        public static string port_ZaehlerNetzBezug = "ZaehlerNetzBezug";
        public static string port_ZaehlerEinspeisung = "ZaehlerEinspeisung";
        public static string port_EinspeiseAbregelung = "EinspeiseAbregelung";

        public static string port_part_OutUmpp = "part_OutUmpp";
        public static string port_part_OutU0 = "part_OutU0";
        public static string port_OutUgen = "OutUgen";
        public static string port_OutIgen_ist = "OutIgen_ist";
        public static string port_InUmpp = "InUmpp";
        public static string port_InIgen = "InIgen";
        public static string port_InIpv_soll = "InIpv_soll";
        public static string port_OutUpv = "OutUpv";
        public static string port_OutUnetz = "OutUnetz";
        public static string port_InInetz = "InInetz";
        public static string port_InIver = "InIver";
        /// <summary>
        /// OutUVer and OutUver differ only in the case of one letter. An ordinal comparison keeps
        /// them apart, while a case-insensitive comparison treats them as one name.
        /// </summary>
        public static string port_OutUVer = "OutUVer";
        public static string port_OutUver = "OutUver";
        public static string port_InIVer_soll = "InIVer_soll";

        /// <summary>
        /// The pv and ver flows each have an energy (E) and a power (P) port in both a geregelt and
        /// an ungeregelt form, which makes four per flow. The losses, clusters and gen that follow
        /// keep the same E/P pairing.
        /// </summary>
        public static string port_Epv_geregelt = "Epv_geregelt";
        public static string port_Ppv_geregelt = "Ppv_geregelt";
        public static string port_Epv_ungeregelt = "Epv_ungeregelt";
        public static string port_Ppv_ungeregelt = "Ppv_ungeregelt";

        public static string port_Ever_ungeregelt = "Ever_ungeregelt";
        public static string port_Pver_ungeregelt = "Pver_ungeregelt";
        public static string port_Ever_geregelt = "Ever_geregelt";
        public static string port_Pver_geregelt = "Pver_geregelt";
        public static string port_Pverluste = "Pverluste";
        public static string port_Everluste = "Everluste";

        public static string port_Eclusters = "Eclusters";
        public static string port_Pclusters = "Pclusters";

        public static string port_Egen = "Egen";
        public static string port_Pgen = "Pgen";

        public static string port_OldSocOut = "OldSocOut";
        public static string port_LastAbwurf1 = "LastAbwurf1";
        public static string port_LastAbwurf2 = "LastAbwurf2";
        public static string port_GeneratorAnWegenSOC = "GeneratorAnWegenSOC";
        public static string port_Regelgroesse = "Regelgroesse";
        public static string port_OnOffOut = "OnOffOut";
        public static string port_GenUeberlast = "GenUeberlast";

        /// <summary>
        /// Current, voltage and capacity each appear as In and Out ports. The capacity also has the
        /// forms OutCpack and InCbatt, which don't pair with each other by name.
        /// </summary>
        public static string port_OutIbatt = "OutIbatt";
        public static string port_InU = "InU";
        public static string port_InUbatt = "InUbatt";
        public static string port_OutU = "OutU";
        public static string port_OutI = "OutI";
        public static string port_InI = "InI";
        public static string port_OutC = "OutC";
        public static string port_InC = "InC";
        public static string port_OutCpack = "OutCpack";
        public static string port_InCbatt = "InCbatt";

        /// <summary>
        /// The _soll and _ist endings split the requested cluster current, which comes in, from the
        /// actual cluster current, which goes out, while the cluster voltage comes in.
        /// </summary>
        public static string port_InUcluster = "InUcluster";
        public static string port_InIcluster_soll = "InIcluster_soll";
        public static string port_OutIcluster_ist = "OutIcluster_ist";

        public static string port_OutSOC = "OutSOC";
        public static string port_OutLoadStrategy = "OutLoadStrategy";
        public static string port_OutSOH = "OutSOH";
        public static string port_InSOC = "InSOC";



        public static string port_OutVer_soll = "OutVer_soll";
        public static string port_OutVer_ist = "OutVer_ist";


        public static string port_part_I = "part_I";
        public static string port_part_OutU = "part_OutU";
        public static string port_part_InI = "part_InI";
        public static string port_part_OutIwr = "part_OutIwr";
        public static string port_part_OutUnetz = "part_OutUnetz";

        /// <summary>
        /// The part_ cluster ports mirror InUcluster, InIcluster_soll and OutIcluster_ist with In
        /// and Out swapped. Each part_ name here is therefore not "part_" plus the plain port text.
        /// </summary>
        public static string port_part_OutUcluster = "part_OutUcluster";
        public static string port_part_OutIcluster_soll = "part_OutIcluster_soll";
        public static string port_part_InIcluster_ist = "part_InIcluster_ist";

        public static string port_part_InSOC = "part_InSOC";
        public static string port_part_InLoadStrategy = "part_InLoadStrategy";
        public static string port_part_GeneratorVorhanden = "part_GeneratorVorhanden";



        public static string port_InP = "InP";
        public static string port_OutP = "OutP";
        public static string port_SOC = "SOC";
        public static string port_SOC10 = "SOC10";
        public static string port_CBatt = "CBatt";
        public static string port_Zyklenbelastung = "Zyklenbelastung";

        public static string port_U_pv = "U_pv";
        public static string port_I_pv = "I_pv";
        public static string port_P_load = "P_load";
        public static string port_U_grid = "U_grid";

        /// <summary>
        /// OutP_batt and OutPbatt differ only by the underscore, so they are two distinct texts;
        /// InP_batt matches the first one's spelling.
        /// </summary>
        public static string port_InP_batt = "InP_batt";
        public static string port_OutP_batt = "OutP_batt";
        public static string port_OutPbatt = "OutPbatt";
        public static string port_I_grid = "I_grid";

        /// <summary>
        /// These seven energy flow ports name a source, then "Zu", "In" or "Ins", then a target.
        /// The flows run from grid to load and battery, from battery to load and grid, and from PV
        /// to load, battery and grid.
        /// </summary>
        public static string port_E_NetzZuLast = "E_NetzZuLast";
        public static string port_E_NetzZuBatterie = "E_NetzZuBatterie";
        public static string port_E_BatterieZuLast = "E_BatterieZuLast";
        public static string port_E_BatterieZuNetz = "E_BatterieZuNetz";
        public static string port_E_PVzuLast = "E_PVzuLast";
        public static string port_E_PVInBatterie = "E_PVInBatterie";
        public static string port_E_PVInsNetz = "E_PVInsNetz";


        /// <summary>
        /// The part_PVFeld_ ports use words similar to the part_PV ports further down, but in a
        /// different order; part_PVFeld_EverlustTemperatur, for example, stands against
        /// part_PVEtempVerlust. The two groups can't be matched by a fixed text rule.
        /// </summary>
        public static string port_part_InPPoptimizerAbregelung = "part_InPPoptimizerAbregelung";
        public static string port_part_InIFeldTracker = "part_InIFeldTracker";
        public static string port_part_OutKennlinie = "part_OutKennlinie";
        public static string port_part_PVFeld_TotalArea = "part_PVFeld_TotalArea";
        public static string port_part_PVFeld_EverlustVerschmutzung = "part_PVFeld_EverlustVerschmutzung";
        public static string port_part_PVFeld_STCPower = "part_PVFeld_STCPower";
        public static string port_part_PVFeld_Eideal = "part_PVFeld_Eideal";
        public static string port_part_PVFeld_EidealUnverschattet = "part_PVFeld_EidealUnverschattet";
        public static string port_part_PVFeld_EverlustTemperatur = "part_PVFeld_EverlustTemperatur";
        public static string port_part_PVFeld_EverlustDioden = "part_PVFeld_EverlustDioden";
        public static string port_part_PVFeld_EverlustMismatch = "part_PVFeld_EverlustMismatch";
        public static string port_part_PVFeld_EgewinnOhmisch = "part_PVFeld_EgewinnOhmisch";
        public static string port_part_PVFeld_EverlustMismatchUser = "part_PVFeld_EverlustMismatchUser";
        public static string port_part_PVFeld_EverlustStringVerkabelung = "part_PVFeld_EverlustStringVerkabelung";
        public static string port_part_PVFeld_EverlustDCKabelGesamt = "part_PVFeld_EverlustDCKabelGesamt";
        public static string port_part_PVFeld_EverlustDCKabel = "part_PVFeld_EverlustDCKabel";

        public static string port_InPDCmaxACAbregelung = "InPDCmaxACAbregelung";
        public static string port_OutUDC = "OutUDC";
        public static string port_OutIDC = "OutIDC";
        public static string port_OutPDCTest = "OutPDCTest";
        public static string port_OutSTCPower = "OutSTCPower";

        /// <summary>
        /// The four MPPTracker_EverlustAbregelung ports end in U, I, P and PAC. The same order
        /// recurs in the part_PVEabregelung ports and in stages PV12 to PV15.
        /// </summary>
        public static string port_MPPTracker_InKennlinie = "MPPTracker_InKennlinie";
        public static string port_InSTCPower = "InSTCPower";
        public static string port_MPPTracker_OutIFeld = "MPPTracker_OutIFeld";
        public static string port_MPPTracker_OutPPoptimizerAbregelung = "MPPTracker_OutPPoptimizerAbregelung";

        public static string port_MPPTracker_Ea = "MPPTracker_Ea";
        public static string port_MPPTracker_Eb = "MPPTracker_Eb";

        public static string port_MPPTracker_EverlustAbregelungU = "MPPTracker_EverlustAbregelungU";
        public static string port_MPPTracker_EverlustAbregelungI = "MPPTracker_EverlustAbregelungI";
        public static string port_MPPTracker_EverlustAbregelungP = "MPPTracker_EverlustAbregelungP";
        public static string port_MPPTracker_EverlustAbregelungPAC = "MPPTracker_EverlustAbregelungPAC";

        /// <summary>
        /// The first four texts are each "part_" plus an existing port text: part_InUDC and InUDC,
        /// part_InIDC and InIDC, part_InPDCTest and InPDCTest, and part_InSTCPower and InSTCPower.
        /// part_OutPDCmaxACAbregelung matches OutPDCmaxACAbregelung in the same way, while
        /// InPDCmaxACAbregelung has no part_ form.
        /// </summary>
        public static string port_part_InUDC = "part_InUDC";
        public static string port_part_InIDC = "part_InIDC";
        public static string port_part_InPDCTest = "part_InPDCTest";
        public static string port_part_InSTCPower = "part_InSTCPower";
        public static string port_part_OutPDCmaxACAbregelung = "part_OutPDCmaxACAbregelung";
        public static string port_InUDC = "InUDC";
        public static string port_InIDC = "InIDC";
        public static string port_InPDCTest = "InPDCTest";
        public static string port_InUNetz = "InUNetz";
        public static string port_OutPDCmaxACAbregelung = "OutPDCmaxACAbregelung";
        public static string port_OutIAC = "OutIAC";


        public static string port_part_MeteoEinstrahlungIn = "part_MeteoEinstrahlungIn";
        public static string port_part_HorizontalEinstrahlungIn = "part_HorizontalEinstrahlungIn";
        public static string port_part_ModulEinstrahlungIn = "part_ModulEinstrahlungIn";
        public static string port_part_VerschattungEinstrahlungIn = "part_VerschattungEinstrahlungIn";
        public static string port_part_ReflexionEinstrahlungIn = "part_ReflexionEinstrahlungIn";

        /// <summary>
        /// In every sv_ field, the text equals the field name without "sv_". Each sv_part_Meteo
        /// text is "part_" plus the matching Meteo text below, for example "part_" +
        /// "Meteo3_Verschattung". The stages are numbered 0 to 5, and the "ä" of Aufständerung is
        /// part of both the field name and the text.
        /// </summary>
        public static string sv_part_Meteo0_GlobalstrahlungHorizontal = "part_Meteo0_GlobalstrahlungHorizontal";
        public static string sv_part_Meteo1_AbweichungVomStandardspektrum = "part_Meteo1_AbweichungVomStandardspektrum";
        public static string sv_part_Meteo2_Aufständerung = "part_Meteo2_Aufständerung";
        public static string sv_part_Meteo3_Verschattung = "part_Meteo3_Verschattung";
        public static string sv_part_Meteo4_Reflexion = "part_Meteo4_Reflexion";
        public static string sv_part_Meteo5_GlobalstrahlungAufModul = "part_Meteo5_GlobalstrahlungAufModul";

        public static string sv_Meteo0_GlobalstrahlungHorizontal = "Meteo0_GlobalstrahlungHorizontal";
        public static string sv_Meteo1_AbweichungVomStandardspektrum = "Meteo1_AbweichungVomStandardspektrum";
        public static string sv_Meteo2_Aufständerung = "Meteo2_Aufständerung";
        public static string sv_Meteo3_Verschattung = "Meteo3_Verschattung";
        public static string sv_Meteo4_Reflexion = "Meteo4_Reflexion";
        public static string sv_Meteo5_GlobalstrahlungAufModul = "Meteo5_GlobalstrahlungAufModul";

        public static string port_part_PVVerschmutzung = "part_PVVerschmutzung";
        public static string port_part_PVTotalArea = "part_PVTotalArea";
        public static string port_part_PVSTCPower = "part_PVSTCPower";
        public static string port_part_PVEideal = "part_PVEideal";
        public static string port_part_PVEidealUnverschattet = "part_PVEidealUnverschattet";
        public static string port_part_PVEtempVerlust = "part_PVEtempVerlust";
        public static string port_part_PVEdiodenVerlust = "part_PVEdiodenVerlust";
        public static string port_part_PVEmismatchUserVerlust = "part_PVEmismatchUserVerlust";
        public static string port_part_PVEmismatchVerlust = "part_PVEmismatchVerlust";
        public static string port_part_PVEohmischGewinn = "part_PVEohmischGewinn";
        public static string port_part_PVEabregelungUVerlust = "part_PVEabregelungUVerlust";
        public static string port_part_PVEabregelungIVerlust = "part_PVEabregelungIVerlust";
        public static string port_part_PVEabregelungPVerlust = "part_PVEabregelungPVerlust";
        public static string port_part_PVEabregelungPACVerlust = "part_PVEabregelungPACVerlust";
        public static string port_part_PVEstringVerkabelungVerlust = "part_PVEstringVerkabelungVerlust";
        public static string port_part_PVEkabelDCVerlust = "part_PVEkabelDCVerlust";
        public static string port_part_PVEtrackerInput = "part_PVEtrackerInput";
        public static string port_part_PVEtrackerOutput = "part_PVEtrackerOutput";

        /// <summary>
        /// The PV stages run from 0 to 17, with two entries numbered 4
        /// (3D_Modulverschattungsverlust and TeillastVerlust), which makes 19 names for 18 numbers.
        /// An ordinal sort of these texts does not follow the numbers: at the third character '1'
        /// comes before '2', so "PV10_" sorts before "PV2_", and since '0' comes before '_',
        /// "PV10_" also sorts before "PV1_".
        /// </summary>
        public static string sv_part_PV0_Globalstrahlung = "part_PV0_Globalstrahlung";
        public static string sv_part_PV1_Verschmutzung = "part_PV1_Verschmutzung";
        public static string sv_part_PV2_STCKonversion = "part_PV2_STCKonversion";
        public static string sv_part_PV3_NennEnergie = "part_PV3_NennEnergie";
        public static string sv_part_PV4_3D_Modulverschattungsverlust = "part_PV4_3D_Modulverschattungsverlust";
        public static string sv_part_PV4_TeillastVerlust = "part_PV4_TeillastVerlust";
        public static string sv_part_PV5_TemperaturVerlust = "part_PV5_TemperaturVerlust";
        public static string sv_part_PV6_DiodenVerlust = "part_PV6_DiodenVerlust";
        public static string sv_part_PV7_MismatchUserVerlust = "part_PV7_MismatchUserVerlust";
        public static string sv_part_PV8_MismatchVerschaltungVerlust = "part_PV8_MismatchVerschaltungVerlust";
        public static string sv_part_PV9_StringVerkabelungVerlust = "part_PV9_StringVerkabelungVerlust";
        public static string sv_part_PV10_VerlustDCVerkabelung = "part_PV10_VerlustDCVerkabelung";
        public static string sv_part_PV11_MoeglicheEnergie = "part_PV11_MoeglicheEnergie";
        public static string sv_part_PV12_AbregelungTrackingbereichVerlust = "part_PV12_AbregelungTrackingbereichVerlust";
        public static string sv_part_PV13_AbregelungDCStromVerlust = "part_PV13_AbregelungDCStromVerlust";
        public static string sv_part_PV14_AbregelungDCLeistungVerlust = "part_PV14_AbregelungDCLeistungVerlust";
        public static string sv_part_PV15_AbregelungACLeistungVerlust = "part_PV15_AbregelungACLeistungVerlust";
        public static string sv_part_PV16_VerlustMPPAnpassung = "part_PV16_VerlustMPPAnpassung";
        public static string sv_part_PV17_ErzeugteEnergie = "part_PV17_ErzeugteEnergie";
        /// <summary>
        /// The plain PV stage names follow the same numbering and include both stage-4 names. Each
        /// sv_part_PV text above is "part_" plus one of these texts.
        /// </summary>
        public static string sv_PV0_Globalstrahlung = "PV0_Globalstrahlung";
        public static string sv_PV1_Verschmutzung = "PV1_Verschmutzung";
        public static string sv_PV2_STCKonversion = "PV2_STCKonversion";
        public static string sv_PV3_NennEnergie = "PV3_NennEnergie";
        public static string sv_PV4_3D_Modulverschattungsverlust = "PV4_3D_Modulverschattungsverlust";
        public static string sv_PV4_TeillastVerlust = "PV4_TeillastVerlust";
        public static string sv_PV5_TemperaturVerlust = "PV5_TemperaturVerlust";
        public static string sv_PV6_DiodenVerlust = "PV6_DiodenVerlust";
        public static string sv_PV7_MismatchUserVerlust = "PV7_MismatchUserVerlust";
        public static string sv_PV8_MismatchVerschaltungVerlust = "PV8_MismatchVerschaltungVerlust";
        public static string sv_PV9_StringVerkabelungVerlust = "PV9_StringVerkabelungVerlust";
        public static string sv_PV10_VerlustDCVerkabelung = "PV10_VerlustDCVerkabelung";
        public static string sv_PV11_MoeglicheEnergie = "PV11_MoeglicheEnergie";
        public static string sv_PV12_AbregelungTrackingbereichVerlust = "PV12_AbregelungTrackingbereichVerlust";
        public static string sv_PV13_AbregelungDCStromVerlust = "PV13_AbregelungDCStromVerlust";
        public static string sv_PV14_AbregelungDCLeistungVerlust = "PV14_AbregelungDCLeistungVerlust";
        public static string sv_PV15_AbregelungACLeistungVerlust = "PV15_AbregelungACLeistungVerlust";
        public static string sv_PV16_VerlustMPPAnpassung = "PV16_VerlustMPPAnpassung";
        public static string sv_PV17_ErzeugteEnergie = "PV17_ErzeugteEnergie";
        /// <summary>
        /// The battery SOC value has no part_ counterpart, unlike every Meteo, PV and WR stage
        /// name.
        /// </summary>
        public static string sv_Batterie_SOC_C10 = "Batterie_SOC_C10";

        /// <summary>
        /// part_WRInput, part_WROutput and part_WRAnzahlWR are "part_" plus the WR port texts
        /// above. The three loss ports are reworded (part_WRkabelACVerlust against
        /// WREverlustACKabel, for example), so prefixing a WR loss port does not give its part_
        /// name.
        /// </summary>
        public static string port_part_WRInput = "part_WRInput";
        public static string port_part_WROutput = "part_WROutput";
        public static string port_part_WRetaAnpassungVerlust = "part_WRetaAnpassungVerlust";
        public static string port_part_WREverlustZusätzlicheAbregelung = "part_WREverlustZusätzlicheAbregelung";
        public static string port_part_WRkabelACVerlust = "part_WRkabelACVerlust";
        public static string port_part_WRAnzahlWR = "part_WRAnzahlWR";

        /// <summary>
        /// The WR stages run from 0 to 5, with two stage-3 names (VerlustEigenverbrauch and
        /// VerlustZusätzlicheAbregelung), which makes seven texts. Every sv_part_WR text is "part_"
        /// plus a plain WR text below.
        /// </summary>
        public static string sv_part_WR0_EingangsEnergie = "part_WR0_EingangsEnergie";
        public static string sv_part_WR1_VerlustAbweichungUVonUnenn = "part_WR1_VerlustAbweichungUVonUnenn";
        public static string sv_part_WR2_VerlustDCACWandlung = "part_WR2_VerlustDCACWandlung";
        public static string sv_part_WR3_VerlustEigenverbrauch = "part_WR3_VerlustEigenverbrauch";
        public static string sv_part_WR3_VerlustZusätzlicheAbregelung = "part_WR3_VerlustZusätzlicheAbregelung";
        public static string sv_part_WR4_VerlustACVerkabelung = "part_WR4_VerlustACVerkabelung";
        public static string sv_part_WR5_EingespeisteEnergie = "part_WR5_EingespeisteEnergie";

        /// <summary>
        /// An ordinal sort keeps this group in stage order, since each number has a single digit.
        /// The two stage-3 names sort by the letters after "WR3_Verlust", so Eigenverbrauch comes
        /// before ZusätzlicheAbregelung.
        /// </summary>
        public static string sv_WR0_EingangsEnergie = "WR0_EingangsEnergie";
        public static string sv_WR1_VerlustAbweichungUVonUnenn = "WR1_VerlustAbweichungUVonUnenn";
        public static string sv_WR2_VerlustDCACWandlung = "WR2_VerlustDCACWandlung";
        public static string sv_WR3_VerlustEigenverbrauch = "WR3_VerlustEigenverbrauch";
        public static string sv_WR3_VerlustZusätzlicheAbregelung = "WR3_VerlustZusätzlicheAbregelung";
        public static string sv_WR4_VerlustACVerkabelung = "WR4_VerlustACVerkabelung";
        public static string sv_WR5_EingespeisteEnergie = "WR5_EingespeisteEnergie";

        public static string port_P = "P";

    }
}
