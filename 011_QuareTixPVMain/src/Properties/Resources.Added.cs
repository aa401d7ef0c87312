// Texts the code reads that no other piece of Resources declares (plain keys; texts in Resources.resx).
namespace QuareTix.PV.Main.Properties {
    public partial class Resources {

        /// <summary>
        /// Each property here is expression-bodied, so every read calls ResourceManager.GetString
        /// anew, with a key equal to the property's name and the culture in resourceCulture.
        /// Nothing is cached in these members, and a changed resourceCulture shows in the very next
        /// read of any of them.
        /// </summary>
        public static string RS_PVSOL => ResourceManager.GetString("RS_PVSOL", resourceCulture);

        /// <summary>
        /// When resourceCulture is null, GetString uses the CurrentUICulture of the thread that
        /// reads the property. A worker thread whose UI culture differs from the UI thread's would
        /// then get other text for the same key.
        /// </summary>
        public static string RS_Design3D => ResourceManager.GetString("RS_Design3D", resourceCulture);

        /// <summary>
        /// If the culture in use has no entry for this key, ResourceManager falls back through the
        /// parent cultures to the neutral resources. Only when no level holds the key does the
        /// property return null.
        /// </summary>
        public static string RS_Batteriesystem => ResourceManager.GetString("RS_Batteriesystem", resourceCulture);

        /// <summary>
        /// A null result is harmless in string concatenation, where C# treats it as empty. Passed
        /// as the format string to string.Format, however, it throws ArgumentNullException.
        /// </summary>
        public static string RS_Benutzerdaten_eingeben => ResourceManager.GetString("RS_Benutzerdaten_eingeben", resourceCulture);

        /// <summary>
        /// The key is a string literal, so changing it without a matching resx entry makes the
        /// property return null in every culture, with no compile error.
        /// </summary>
        public static string RS_Ansprechpartner => ResourceManager.GetString("RS_Ansprechpartner", resourceCulture);

        /// <summary>
        /// LSK_Hover and LSK_Pressed are two separate keys. A culture may supply one and fall back
        /// for the other, so the pair can come from different cultures.
        /// </summary>
        public static string LSK_Hover => ResourceManager.GetString("LSK_Hover", resourceCulture);

        public static string LSK_Pressed => ResourceManager.GetString("LSK_Pressed", resourceCulture);

        /// <summary>
        /// ResourceManager compares keys case-sensitively unless its IgnoreCase is set.
        /// RS_ArtDerAnlage and RS_Anlagenart below are therefore unrelated entries, and so would be
        /// two keys that differ only in letter case.
        /// </summary>
        public static string RS_ArtDerAnlage => ResourceManager.GetString("RS_ArtDerAnlage", resourceCulture);

        /// <summary>
        /// RS_3D_Planung, RS_3D_Visualisierung and RS_Design3D are three distinct keys. A culture
        /// that translates one of them still falls back for the others.
        /// </summary>
        public static string RS_3D_Planung => ResourceManager.GetString("RS_3D_Planung", resourceCulture);

        /// <summary>
        /// GetString throws InvalidOperationException if the entry under this key is not a string,
        /// such as an image. The property has no catch, so the exception reaches the caller.
        /// </summary>
        public static string Arg_Dest => ResourceManager.GetString("Arg_Dest", resourceCulture);

        public static string Arg_Empty => ResourceManager.GetString("Arg_Empty", resourceCulture);

        public static string Arg_UInt64 => ResourceManager.GetString("Arg_UInt64", resourceCulture);

        public static string BeiEinzelsystemenKannNurEinLastabwurfDefiniertWerden => ResourceManager.GetString("BeiEinzelsystemenKannNurEinLastabwurfDefiniertWerden", resourceCulture);

        public static string CAD_FontNewLine => ResourceManager.GetString("CAD_FontNewLine", resourceCulture);

        public static string CableText => ResourceManager.GetString("CableText", resourceCulture);

        /// <summary>
        /// The key keeps the spelling Intialize and the ß of Ausgangsgrößen exactly. Keys are
        /// compared character by character, without Unicode normalization, so ss in place of ß or a
        /// differently composed character would not find this entry.
        /// </summary>
        public static string DBBatterieInvPresenter_Intialize_Ausgangsgrößen => ResourceManager.GetString("DBBatterieInvPresenter_Intialize_Ausgangsgrößen", resourceCulture);

        public static string DBBatterieInvPresenter_Intialize_Batteriedaten => ResourceManager.GetString("DBBatterieInvPresenter_Intialize_Batteriedaten", resourceCulture);

        public static string DBBatterieInvPresenter_Intialize_Eingangsgrößen => ResourceManager.GetString("DBBatterieInvPresenter_Intialize_Eingangsgrößen", resourceCulture);

        /// <summary>
        /// The four DBBatterieInvPresenter_Intialize_ keys are read one by one and nothing groups
        /// them, so each needs its own entry in every translated culture.
        /// </summary>
        public static string DBBatterieInvPresenter_Intialize_Wirkungsgrad_Leistungsaufnahme => ResourceManager.GetString("DBBatterieInvPresenter_Intialize_Wirkungsgrad_Leistungsaufnahme", resourceCulture);

        public static string DerWechselrichterHatKeinenPassendenAuslegungsbereich => ResourceManager.GetString("DerWechselrichterHatKeinenPassendenAuslegungsbereich", resourceCulture);

        public static string DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort => ResourceManager.GetString("DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort", resourceCulture);

        public static string ErmittelnSieDieWechselrichterkonfigurationenDurchKlickenAufSucheStarten => ResourceManager.GetString("ErmittelnSieDieWechselrichterkonfigurationenDurchKlickenAufSucheStarten", resourceCulture);

        /// <summary>
        /// A stored copy of the returned text does not follow a later language change. Only a fresh
        /// read of the property reflects the new resourceCulture.
        /// </summary>
        public static string ErrorFormat => ResourceManager.GetString("ErrorFormat", resourceCulture);

        /// <summary>
        /// EtaDcAc_X and EtaDcAc_Y differ only in the last letter and are separate entries. Mixing
        /// them up compiles without warning, since both are strings.
        /// </summary>
        public static string EtaDcAc_X => ResourceManager.GetString("EtaDcAc_X", resourceCulture);

        public static string EtaDcAc_Y => ResourceManager.GetString("EtaDcAc_Y", resourceCulture);

        public static string EtaUin => ResourceManager.GetString("EtaUin", resourceCulture);

        /// <summary>
        /// The _1 suffix is part of the key. This key and the next one share a prefix but are
        /// looked up independently.
        /// </summary>
        public static string FormVerschaltung_SortierleisteAnzeigen_1 => ResourceManager.GetString("FormVerschaltung_SortierleisteAnzeigen_1", resourceCulture);

        public static string FormVerschaltung_SortierleisteAnzeigen_wurden_von_der_Berechnung_ausgeschlossen => ResourceManager.GetString("FormVerschaltung_SortierleisteAnzeigen_wurden_von_der_Berechnung_ausgeschlossen", resourceCulture);

        public static string InformationText => ResourceManager.GetString("InformationText", resourceCulture);

        public static string MppKonfigZeile => ResourceManager.GetString("MppKonfigZeile", resourceCulture);

        /// <summary>
        /// NA and RS_NA further down are different keys and can hold different texts. Nothing here
        /// ties one to the other.
        /// </summary>
        public static string NA => ResourceManager.GetString("NA", resourceCulture);

        public static string RS_3D_Visualisierung => ResourceManager.GetString("RS_3D_Visualisierung", resourceCulture);

        public static string RS_4_ErgebnisseDerSimulation => ResourceManager.GetString("RS_4_ErgebnisseDerSimulation", resourceCulture);

        public static string RS_AC1 => ResourceManager.GetString("RS_AC1", resourceCulture);

        public static string RS_ACLeitung => ResourceManager.GetString("RS_ACLeitung", resourceCulture);

        public static string RS_ACWirkleistung => ResourceManager.GetString("RS_ACWirkleistung", resourceCulture);

        public static string RS_AC_Netz => ResourceManager.GetString("RS_AC_Netz", resourceCulture);

        public static string RS_AbLeistung => ResourceManager.GetString("RS_AbLeistung", resourceCulture);

        public static string RS_Abbildung => ResourceManager.GetString("RS_Abbildung", resourceCulture);

        public static string RS_Abbildungstext => ResourceManager.GetString("RS_Abbildungstext", resourceCulture);

        public static string RS_Abbildungstext3D => ResourceManager.GetString("RS_Abbildungstext3D", resourceCulture);

        public static string RS_Abfrage_bei_GeoNames => ResourceManager.GetString("RS_Abfrage_bei_GeoNames", resourceCulture);

        public static string RS_AbgegebeneEnergie => ResourceManager.GetString("RS_AbgegebeneEnergie", resourceCulture);

        public static string RS_AbschattungNichtVorhanden => ResourceManager.GetString("RS_AbschattungNichtVorhanden", resourceCulture);

        public static string RS_Abschreibungen => ResourceManager.GetString("RS_Abschreibungen", resourceCulture);

        public static string RS_Abschreibungsdauer => ResourceManager.GetString("RS_Abschreibungsdauer", resourceCulture);

        public static string RS_Abschreibungsrate => ResourceManager.GetString("RS_Abschreibungsrate", resourceCulture);

        public static string RS_AbsolutesMaximumDesDimensionierungsfaktors => ResourceManager.GetString("RS_AbsolutesMaximumDesDimensionierungsfaktors", resourceCulture);

        public static string RS_AbsolutesMinimumDesDimensionierungsfaktors => ResourceManager.GetString("RS_AbsolutesMinimumDesDimensionierungsfaktors", resourceCulture);

        public static string RS_Abweichung_vom_Standardspektrum => ResourceManager.GetString("RS_Abweichung_vom_Standardspektrum", resourceCulture);

        public static string RS_Ac_Verlust => ResourceManager.GetString("RS_Ac_Verlust", resourceCulture);

        /// <summary>
        /// RS_Adresse, RS_Adresse_Anlage and RS_Adresse_Kunde share a prefix, but lookup uses the
        /// whole key. A longer key never falls back to a shorter one.
        /// </summary>
        public static string RS_Adresse => ResourceManager.GetString("RS_Adresse", resourceCulture);

        public static string RS_Adresse_Anlage => ResourceManager.GetString("RS_Adresse_Anlage", resourceCulture);

        public static string RS_Adresse_Kunde => ResourceManager.GetString("RS_Adresse_Kunde", resourceCulture);

        public static string RS_Aendern => ResourceManager.GetString("RS_Aendern", resourceCulture);

        public static string RS_AfterSolarSystem => ResourceManager.GetString("RS_AfterSolarSystem", resourceCulture);

        public static string RS_Ah => ResourceManager.GetString("RS_Ah", resourceCulture);

        public static string RS_Albedo => ResourceManager.GetString("RS_Albedo", resourceCulture);

        public static string RS_AlleUnternehmen => ResourceManager.GetString("RS_AlleUnternehmen", resourceCulture);

        public static string RS_Amortisationsdauer => ResourceManager.GetString("RS_Amortisationsdauer", resourceCulture);

        public static string RS_An_imSinneVon_VerbundenMit => ResourceManager.GetString("RS_An_imSinneVon_VerbundenMit", resourceCulture);

        public static string RS_Angebotsdatum => ResourceManager.GetString("RS_Angebotsdatum", resourceCulture);

        public static string RS_Angebotsnummer => ResourceManager.GetString("RS_Angebotsnummer", resourceCulture);

        /// <summary>
        /// The ü must appear in the resx key as the same UTF-16 character. Otherwise the lookup
        /// misses in every culture and the property returns null.
        /// </summary>
        public static string RS_Anlage_prüfen => ResourceManager.GetString("RS_Anlage_prüfen", resourceCulture);

        public static string RS_Anlagenart => ResourceManager.GetString("RS_Anlagenart", resourceCulture);

        public static string RS_Anlagendaten => ResourceManager.GetString("RS_Anlagendaten", resourceCulture);

        public static string RS_Anlagenleistung => ResourceManager.GetString("RS_Anlagenleistung", resourceCulture);

        public static string RS_Anlagennutzungsgrad => ResourceManager.GetString("RS_Anlagennutzungsgrad", resourceCulture);

        public static string RS_AnlagennutzungsgradAlleWr => ResourceManager.GetString("RS_AnlagennutzungsgradAlleWr", resourceCulture);

        public static string RS_Anlagenstandort => ResourceManager.GetString("RS_Anlagenstandort", resourceCulture);

        public static string RS_Annuitaetenkredit => ResourceManager.GetString("RS_Annuitaetenkredit", resourceCulture);

        public static string RS_Anschrift => ResourceManager.GetString("RS_Anschrift", resourceCulture);

        public static string RS_Anthrazit => ResourceManager.GetString("RS_Anthrazit", resourceCulture);

        public static string RS_Anthrazitmatt => ResourceManager.GetString("RS_Anthrazitmatt", resourceCulture);

        public static string RS_AnzBelegterFL => ResourceManager.GetString("RS_AnzBelegterFL", resourceCulture);

        public static string RS_AnzPVModuleUnverschaltet => ResourceManager.GetString("RS_AnzPVModuleUnverschaltet", resourceCulture);

        public static string RS_Anzahl => ResourceManager.GetString("RS_Anzahl", resourceCulture);

        public static string RS_AnzahlDerZellenInReihe => ResourceManager.GetString("RS_AnzahlDerZellenInReihe", resourceCulture);

        public static string RS_AnzahlPhasen => ResourceManager.GetString("RS_AnzahlPhasen", resourceCulture);

        public static string RS_AnzahlUnterschiedlicherWechselrichtermodelle => ResourceManager.GetString("RS_AnzahlUnterschiedlicherWechselrichtermodelle", resourceCulture);

        public static string RS_AnzahlWRModelle => ResourceManager.GetString("RS_AnzahlWRModelle", resourceCulture);

        public static string RS_AnzahlWRUeberschritten => ResourceManager.GetString("RS_AnzahlWRUeberschritten", resourceCulture);

        public static string RS_AnzahlWRUnterschritten => ResourceManager.GetString("RS_AnzahlWRUnterschritten", resourceCulture);

        /// <summary>
        /// If the source were read in an encoding that alters ä, this literal would no longer match
        /// the resx key, and the property would return null.
        /// </summary>
        public static string RS_Anzahl_Batteriestränge => ResourceManager.GetString("RS_Anzahl_Batteriestränge", resourceCulture);

        public static string RS_Anzahl_Systemkomponeten => ResourceManager.GetString("RS_Anzahl_Systemkomponeten", resourceCulture);

        /// <summary>
        /// Static properties need no instance, so this can be read before any window exists. Read
        /// before the language is set at start, it yields the text for whatever resourceCulture
        /// holds at that moment.
        /// </summary>
        public static string RS_Apr => ResourceManager.GetString("RS_Apr", resourceCulture);

        public static string RS_Arbeitskosten => ResourceManager.GetString("RS_Arbeitskosten", resourceCulture);

        public static string RS_ArtDerAbschreibung => ResourceManager.GetString("RS_ArtDerAbschreibung", resourceCulture);

        public static string RS_AufbauDerAnlage => ResourceManager.GetString("RS_AufbauDerAnlage", resourceCulture);

        public static string RS_AufgenommeneEnergie => ResourceManager.GetString("RS_AufgenommeneEnergie", resourceCulture);

        public static string RS_AufgestaendertDach => ResourceManager.GetString("RS_AufgestaendertDach", resourceCulture);

        public static string RS_AufgestaendertFreiflaeche => ResourceManager.GetString("RS_AufgestaendertFreiflaeche", resourceCulture);

        public static string RS_Aufstaenderungswinkel => ResourceManager.GetString("RS_Aufstaenderungswinkel", resourceCulture);

        public static string RS_Aug => ResourceManager.GetString("RS_Aug", resourceCulture);

        public static string RS_Auslastung => ResourceManager.GetString("RS_Auslastung", resourceCulture);

        public static string RS_Auslegungsbereich => ResourceManager.GetString("RS_Auslegungsbereich", resourceCulture);

        public static string RS_Ausrichtung => ResourceManager.GetString("RS_Ausrichtung", resourceCulture);

        public static string RS_Ausstehende_Kreditzahlungen => ResourceManager.GetString("RS_Ausstehende_Kreditzahlungen", resourceCulture);

        public static string RS_Auswahl => ResourceManager.GetString("RS_Auswahl", resourceCulture);

        public static string RS_Autarkiegrad => ResourceManager.GetString("RS_Autarkiegrad", resourceCulture);

        public static string RS_Autonomiezeit => ResourceManager.GetString("RS_Autonomiezeit", resourceCulture);

        public static string RS_Außentemperatur => ResourceManager.GetString("RS_Außentemperatur", resourceCulture);

        public static string RS_Azimut => ResourceManager.GetString("RS_Azimut", resourceCulture);

        public static string RS_BWRText => ResourceManager.GetString("RS_BWRText", resourceCulture);

        public static string RS_BahSummaryVal => ResourceManager.GetString("RS_BahSummaryVal", resourceCulture);

        public static string RS_Barwerte => ResourceManager.GetString("RS_Barwerte", resourceCulture);

        public static string RS_Basisdaten => ResourceManager.GetString("RS_Basisdaten", resourceCulture);

        public static string RS_BateryTyp => ResourceManager.GetString("RS_BateryTyp", resourceCulture);

        public static string RS_BattSchonB_Stufe => ResourceManager.GetString("RS_BattSchonB_Stufe", resourceCulture);

        public static string RS_BattSys_BoostLoadBrauchtHoehereLadeleistung => ResourceManager.GetString("RS_BattSys_BoostLoadBrauchtHoehereLadeleistung", resourceCulture);

        public static string RS_Batterie => ResourceManager.GetString("RS_Batterie", resourceCulture);

        public static string RS_BatterieGross => ResourceManager.GetString("RS_BatterieGross", resourceCulture);

        public static string RS_BatterieLebensdauer => ResourceManager.GetString("RS_BatterieLebensdauer", resourceCulture);

        public static string RS_BatterieWRplural => ResourceManager.GetString("RS_BatterieWRplural", resourceCulture);

        public static string RS_BatterieZuTagesverbrauch => ResourceManager.GetString("RS_BatterieZuTagesverbrauch", resourceCulture);

        public static string RS_Batterieaufladung => ResourceManager.GetString("RS_Batterieaufladung", resourceCulture);

        public static string RS_Batterieenergie => ResourceManager.GetString("RS_Batterieenergie", resourceCulture);

        public static string RS_Batterieenergie_zur_Verbrauchsdeckung => ResourceManager.GetString("RS_Batterieenergie_zur_Verbrauchsdeckung", resourceCulture);

        /// <summary>
        /// RS_Batteriekapazitaet and RS_Batteriekapazitaet2 are separate entries. The digit is part
        /// of the key and does not select a variant of the first.
        /// </summary>
        public static string RS_Batteriekapazitaet => ResourceManager.GetString("RS_Batteriekapazitaet", resourceCulture);

        public static string RS_Batteriekapazitaet2 => ResourceManager.GetString("RS_Batteriekapazitaet2", resourceCulture);

        public static string RS_Batterieladung => ResourceManager.GetString("RS_Batterieladung", resourceCulture);

        public static string RS_Batterieleerspannung => ResourceManager.GetString("RS_Batterieleerspannung", resourceCulture);

        public static string RS_Batteriemodell => ResourceManager.GetString("RS_Batteriemodell", resourceCulture);

        public static string RS_Batteriemodelle => ResourceManager.GetString("RS_Batteriemodelle", resourceCulture);

        /// <summary>
        /// RS_Batteriemodelle, RS_Batteriemodelle2 and RS_BatteriemodelleAusgewaehlt are three
        /// lookups. Each culture resolves and falls back for each of them on its own.
        /// </summary>
        public static string RS_Batteriemodelle2 => ResourceManager.GetString("RS_Batteriemodelle2", resourceCulture);

        public static string RS_BatteriemodelleAusgewaehlt => ResourceManager.GetString("RS_BatteriemodelleAusgewaehlt", resourceCulture);

        public static string RS_Batterien => ResourceManager.GetString("RS_Batterien", resourceCulture);

        public static string RS_Batteriespannung => ResourceManager.GetString("RS_Batteriespannung", resourceCulture);

        public static string RS_Batteriesysteme => ResourceManager.GetString("RS_Batteriesysteme", resourceCulture);

        public static string RS_Batteriesystemspannung_DC => ResourceManager.GetString("RS_Batteriesystemspannung_DC", resourceCulture);

        /// <summary>
        /// The key keeps the spelling Batteriesytemspannung. Changing that spelling in code alone
        /// would make the property return null until the resx key is renamed too.
        /// </summary>
        public static string RS_Batteriesytemspannung_passt_nicht => ResourceManager.GetString("RS_Batteriesytemspannung_passt_nicht", resourceCulture);

        public static string RS_Batterietausch => ResourceManager.GetString("RS_Batterietausch", resourceCulture);

        public static string RS_Batteriewechselrichter => ResourceManager.GetString("RS_Batteriewechselrichter", resourceCulture);

        public static string RS_BearbeiterIn => ResourceManager.GetString("RS_BearbeiterIn", resourceCulture);

        public static string RS_BeforeSolarSystem => ResourceManager.GetString("RS_BeforeSolarSystem", resourceCulture);

        public static string RS_Belegungsfeld => ResourceManager.GetString("RS_Belegungsfeld", resourceCulture);

        public static string RS_BerechnungAbschattungsverluste => ResourceManager.GetString("RS_BerechnungAbschattungsverluste", resourceCulture);

        public static string RS_BestellscheinPdf => ResourceManager.GetString("RS_BestellscheinPdf", resourceCulture);

        public static string RS_Betrachtungszeitraum => ResourceManager.GetString("RS_Betrachtungszeitraum", resourceCulture);

        public static string RS_Betriebsart => ResourceManager.GetString("RS_Betriebsart", resourceCulture);

        public static string RS_Betriebskosten => ResourceManager.GetString("RS_Betriebskosten", resourceCulture);

        public static string RS_Bezugstarif => ResourceManager.GetString("RS_Bezugstarif", resourceCulture);

        public static string RS_Bezugstarife => ResourceManager.GetString("RS_Bezugstarife", resourceCulture);

        public static string RS_BezugstarifeNichtUebernommen => ResourceManager.GetString("RS_BezugstarifeNichtUebernommen", resourceCulture);

        public static string RS_BildDateienBMP => ResourceManager.GetString("RS_BildDateienBMP", resourceCulture);

        public static string RS_BitteAktualisierenSieDieMeteoSynModulDatenbank => ResourceManager.GetString("RS_BitteAktualisierenSieDieMeteoSynModulDatenbank", resourceCulture);

        public static string RS_BitteBezugstarifPruefen => ResourceManager.GetString("RS_BitteBezugstarifPruefen", resourceCulture);

        public static string RS_BitteEinspeisetarifAuswaehlen => ResourceManager.GetString("RS_BitteEinspeisetarifAuswaehlen", resourceCulture);

        public static string RS_BitteEinspeisetarifPruefen => ResourceManager.GetString("RS_BitteEinspeisetarifPruefen", resourceCulture);

        public static string RS_BitteInbetriebnahmePruefen => ResourceManager.GetString("RS_BitteInbetriebnahmePruefen", resourceCulture);

        public static string RS_BitteInstallierenSieDasMeteoSynModul => ResourceManager.GetString("RS_BitteInstallierenSieDasMeteoSynModul", resourceCulture);

        public static string RS_BitteInstallierenSieDieKlimadaten => ResourceManager.GetString("RS_BitteInstallierenSieDieKlimadaten", resourceCulture);

        public static string RS_BitteKlimadatenPruefen => ResourceManager.GetString("RS_BitteKlimadatenPruefen", resourceCulture);

        public static string RS_BittePruefenSieEinspeisetarifAnwendungsGueltigkeit => ResourceManager.GetString("RS_BittePruefenSieEinspeisetarifAnwendungsGueltigkeit", resourceCulture);

        public static string RS_BittePruefenSieEinspeisetarifAuszahlungsGueltigkeit => ResourceManager.GetString("RS_BittePruefenSieEinspeisetarifAuszahlungsGueltigkeit", resourceCulture);

        /// <summary>
        /// Short keys such as RS_C, RS_K and RS_m are ordinary entries. Their brevity brings no
        /// special lookup rule.
        /// </summary>
        public static string RS_C => ResourceManager.GetString("RS_C", resourceCulture);

        public static string RS_DC => ResourceManager.GetString("RS_DC", resourceCulture);

        public static string RS_Dc_Verlust => ResourceManager.GetString("RS_Dc_Verlust", resourceCulture);

        public static string RS_Degree => ResourceManager.GetString("RS_Degree", resourceCulture);

        public static string RS_DieseRubrikEnthaeltKeineDaten => ResourceManager.GetString("RS_DieseRubrikEnthaeltKeineDaten", resourceCulture);

        public static string RS_DownloadFortschrittLaufzeit => ResourceManager.GetString("RS_DownloadFortschrittLaufzeit", resourceCulture);

        public static string RS_DownloadFortschrittVerbleibend => ResourceManager.GetString("RS_DownloadFortschrittVerbleibend", resourceCulture);

        public static string RS_DownloadGeschwindigkeit => ResourceManager.GetString("RS_DownloadGeschwindigkeit", resourceCulture);

        public static string RS_DownloadProgress => ResourceManager.GetString("RS_DownloadProgress", resourceCulture);

        public static string RS_EEGVergTariP => ResourceManager.GetString("RS_EEGVergTariP", resourceCulture);

        public static string RS_Ertrag => ResourceManager.GetString("RS_Ertrag", resourceCulture);

        public static string RS_EtaInput => ResourceManager.GetString("RS_EtaInput", resourceCulture);

        public static string RS_Gesamt_Flaeche => ResourceManager.GetString("RS_Gesamt_Flaeche", resourceCulture);

        public static string RS_GesamtverlustKabel => ResourceManager.GetString("RS_GesamtverlustKabel", resourceCulture);

        public static string RS_GesamtverlustProzent => ResourceManager.GetString("RS_GesamtverlustProzent", resourceCulture);

        public static string RS_Grad => ResourceManager.GetString("RS_Grad", resourceCulture);

        public static string RS_HilfeFuer => ResourceManager.GetString("RS_HilfeFuer", resourceCulture);

        public static string RS_InverterNeu => ResourceManager.GetString("RS_InverterNeu", resourceCulture);

        public static string RS_K => ResourceManager.GetString("RS_K", resourceCulture);

        public static string RS_Kabelkosten => ResourceManager.GetString("RS_Kabelkosten", resourceCulture);

        public static string RS_Kabelstueck => ResourceManager.GetString("RS_Kabelstueck", resourceCulture);

        public static string RS_KonfigAnzahl => ResourceManager.GetString("RS_KonfigAnzahl", resourceCulture);

        public static string RS_Leer => ResourceManager.GetString("RS_Leer", resourceCulture);

        public static string RS_Leerzeichen => ResourceManager.GetString("RS_Leerzeichen", resourceCulture);

        public static string RS_Leitungsverluste0 => ResourceManager.GetString("RS_Leitungsverluste0", resourceCulture);

        public static string RS_MSG5 => ResourceManager.GetString("RS_MSG5", resourceCulture);

        public static string RS_Menge => ResourceManager.GetString("RS_Menge", resourceCulture);

        public static string RS_MinimaleAnzahlEnS => ResourceManager.GetString("RS_MinimaleAnzahlEnS", resourceCulture);

        public static string RS_MinimaleAnzahlTrafos => ResourceManager.GetString("RS_MinimaleAnzahlTrafos", resourceCulture);

        public static string RS_ModulText => ResourceManager.GetString("RS_ModulText", resourceCulture);

        public static string RS_ModuleAreaSaved => ResourceManager.GetString("RS_ModuleAreaSaved", resourceCulture);

        public static string RS_Modulwirkungsgrad => ResourceManager.GetString("RS_Modulwirkungsgrad", resourceCulture);

        public static string RS_NA => ResourceManager.GetString("RS_NA", resourceCulture);

        public static string RS_NoInput => ResourceManager.GetString("RS_NoInput", resourceCulture);

        public static string RS_Preissteigerung => ResourceManager.GetString("RS_Preissteigerung", resourceCulture);

        public static string RS_ProExpertDatenbanken => ResourceManager.GetString("RS_ProExpertDatenbanken", resourceCulture);

        public static string RS_Prozent => ResourceManager.GetString("RS_Prozent", resourceCulture);

        public static string RS_PvFelderName => ResourceManager.GetString("RS_PvFelderName", resourceCulture);

        public static string RS_RW_wurde_ausgewaehlt => ResourceManager.GetString("RS_RW_wurde_ausgewaehlt", resourceCulture);

        public static string RS_RechteckTextText => ResourceManager.GetString("RS_RechteckTextText", resourceCulture);

        /// <summary>
        /// RS_SCHRITT1 to RS_SCHRITT5 are five fixed keys. No code here builds a key from a number,
        /// so a further one needs its own property and resx entry.
        /// </summary>
        public static string RS_SCHRITT1 => ResourceManager.GetString("RS_SCHRITT1", resourceCulture);

        public static string RS_SCHRITT2 => ResourceManager.GetString("RS_SCHRITT2", resourceCulture);

        public static string RS_SCHRITT3 => ResourceManager.GetString("RS_SCHRITT3", resourceCulture);

        public static string RS_SCHRITT4 => ResourceManager.GetString("RS_SCHRITT4", resourceCulture);

        public static string RS_SCHRITT5 => ResourceManager.GetString("RS_SCHRITT5", resourceCulture);

        public static string RS_Schaltschema => ResourceManager.GetString("RS_Schaltschema", resourceCulture);

        public static string RS_SpaceAsString => ResourceManager.GetString("RS_SpaceAsString", resourceCulture);

        public static string RS_StandardAC => ResourceManager.GetString("RS_StandardAC", resourceCulture);

        public static string RS_StartMessage => ResourceManager.GetString("RS_StartMessage", resourceCulture);

        public static string RS_Strang_Verlust => ResourceManager.GetString("RS_Strang_Verlust", resourceCulture);

        public static string RS_Strangkabel => ResourceManager.GetString("RS_Strangkabel", resourceCulture);

        public static string RS_Strom1 => ResourceManager.GetString("RS_Strom1", resourceCulture);

        public static string RS_System => ResourceManager.GetString("RS_System", resourceCulture);

        public static string RS_Tab => ResourceManager.GetString("RS_Tab", resourceCulture);

        public static string RS_Tarif_Euro_kWh => ResourceManager.GetString("RS_Tarif_Euro_kWh", resourceCulture);

        public static string RS_TextFI => ResourceManager.GetString("RS_TextFI", resourceCulture);

        public static string RS_TextLS => ResourceManager.GetString("RS_TextLS", resourceCulture);

        public static string RS_Unit_Percent => ResourceManager.GetString("RS_Unit_Percent", resourceCulture);

        public static string RS_VarTexts => ResourceManager.GetString("RS_VarTexts", resourceCulture);

        public static string RS_Verlust => ResourceManager.GetString("RS_Verlust", resourceCulture);

        public static string RS_WRText => ResourceManager.GetString("RS_WRText", resourceCulture);

        public static string RS_WertSollZwischenUndLiegen => ResourceManager.GetString("RS_WertSollZwischenUndLiegen", resourceCulture);

        public static string RS_Wh => ResourceManager.GetString("RS_Wh", resourceCulture);

        public static string RS_Ws => ResourceManager.GetString("RS_Ws", resourceCulture);

        public static string RS_XMLValidationException => ResourceManager.GetString("RS_XMLValidationException", resourceCulture);

        public static string RS_berechnet => ResourceManager.GetString("RS_berechnet", resourceCulture);

        public static string RS_kWh => ResourceManager.GetString("RS_kWh", resourceCulture);

        public static string RS_kWh_Bedingung => ResourceManager.GetString("RS_kWh_Bedingung", resourceCulture);

        public static string RS_m => ResourceManager.GetString("RS_m", resourceCulture);

        public static string RS_m2 => ResourceManager.GetString("RS_m2", resourceCulture);

        public static string RS_mal => ResourceManager.GetString("RS_mal", resourceCulture);

        public static string RS_tariffPanelPresenter_Minute => ResourceManager.GetString("RS_tariffPanelPresenter_Minute", resourceCulture);

        public static string RS_xxx => ResourceManager.GetString("RS_xxx", resourceCulture);

        /// <summary>
        /// A key that starts with Ä still begins with a letter, so C# accepts it as a property
        /// name. The resx key must use the same characters.
        /// </summary>
        public static string RS_ÄnderungenSpeichern => ResourceManager.GetString("RS_ÄnderungenSpeichern", resourceCulture);

        public static string ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr => ResourceManager.GetString("ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr", resourceCulture);

        public static string TD_WithFormat => ResourceManager.GetString("TD_WithFormat", resourceCulture);

        /// <summary>
        /// The double underscore and the Ü are part of the key. Both the property name and the
        /// literal keep them, and a single underscore would not match.
        /// </summary>
        public static string VV9ÜBR_Anzahl_WR_F0__N => ResourceManager.GetString("VV9ÜBR_Anzahl_WR_F0__N", resourceCulture);

        public static string XT_Richtig => ResourceManager.GetString("XT_Richtig", resourceCulture);

        public static string b_close2 => ResourceManager.GetString("b_close2", resourceCulture);

        /// <summary>
        /// The class_ prefix is only part of the key text. The lookup goes to the same
        /// ResourceManager and culture as every other property here.
        /// </summary>
        public static string class_LaderegelungConfig__LadestromFuerAlleWR_2 => ResourceManager.GetString("class_LaderegelungConfig__LadestromFuerAlleWR_2", resourceCulture);

        /// <summary>
        /// This value is looked up per culture like any text. A satellite resource for the active
        /// culture could therefore supply a different value than the neutral resources.
        /// </summary>
        public static string connectionString => ResourceManager.GetString("connectionString", resourceCulture);

        /// <summary>
        /// The lower-case rs_ prefix is part of the key. With case-sensitive lookup, an entry named
        /// RS_Bestaetigung would not be found through this property.
        /// </summary>
        public static string rs_Bestaetigung => ResourceManager.GetString("rs_Bestaetigung", resourceCulture);

        /// <summary>
        /// The sRS_ and sR_ keys are distinct from the RS_ keys, because the leading letters change
        /// the key. For example, sRS_x and RS_xxx are separate entries.
        /// </summary>
        public static string sRS_OXleungendcvonrmX => ResourceManager.GetString("sRS_OXleungendcvonrmX", resourceCulture);

        public static string sRS_XXmm => ResourceManager.GetString("sRS_XXmm", resourceCulture);

        public static string sRS_XXmmkX => ResourceManager.GetString("sRS_XXmmkX", resourceCulture);

        public static string sRS_anDCex2 => ResourceManager.GetString("sRS_anDCex2", resourceCulture);

        public static string sRS_x => ResourceManager.GetString("sRS_x", resourceCulture);

        public static string sR_OXYZ => ResourceManager.GetString("sR_OXYZ", resourceCulture);

        /// <summary>
        /// sep1, sep3 and sep4 are independent keys, and no property here reads a key sep2. Each is
        /// resolved for the culture on its own.
        /// </summary>
        public static string sep1 => ResourceManager.GetString("sep1", resourceCulture);

        public static string sep3 => ResourceManager.GetString("sep3", resourceCulture);

        public static string sep4 => ResourceManager.GetString("sep4", resourceCulture);

        /// <summary>
        /// This key comes after the alphabetical run but is looked up like the rest. The order of
        /// declaration has no effect on which text a read returns.
        /// </summary>
        public static string RS_geplanteGenLeistungWpAnzMod => ResourceManager.GetString("RS_geplanteGenLeistungWpAnzMod", resourceCulture);
    }
}
