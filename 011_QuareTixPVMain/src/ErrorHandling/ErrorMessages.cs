/*
 * Exposes user-facing message texts as read-only static string properties, each of which returns
 * one member of the Resources class. The class stores no strings and no state of its own. Every
 * getter reads its Resources member again on each access, so callers always receive whatever
 * Resources supplies at the moment of the call. A property's name and the resource key it reads
 * often differ, so the key on the getter line, not the property name, decides which text is shown.
 */
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.ErrorHandling
{
    /// <summary>
    /// Adding a message means adding another get-only static property that returns one Resources
    /// member. Because each property refers to that member directly, a key missing from Resources
    /// is a compile error here rather than an empty string at runtime. Renaming a property does not
    /// rename its resource key, and renaming a key does not rename the property.
    /// </summary>
    public static class ErrorMessages
    {
        /// <summary>
        /// The property name and the key it returns share no wording, so a search for one will not
        /// find the other.
        /// </summary>
        public static string MeteoDataErsetzt
        {
            get { return Resources.RS_KeineKlimadatenGefunden; }
        }
        /// <summary>
        /// Callers use this name, but the text comes from the key RS_LadenPP1; edit that entry to
        /// change what the user sees.
        /// </summary>
        public static string AlteProjektDaten
        {
            get { return Resources.RS_LadenPP1; }
        }

        public static string DachflaechePruefen
        {
            get { return Resources.RS_SieHabenDiePVModulparameterVeraendertBittePruefenSieNochmalDieBelegungDerDachflaeche; }
        }

        /// <summary>
        /// This property and the next one form an over/under pair of properties. Each reads its own
        /// key, so changing one text leaves the other as it is.
        /// </summary>
        public static string ModulanzahlInReiheUeberschritten
        {
            get { return Resources.RS_ModulanzahlInReiheUeberschritten; }
        }
        public static string ModulanzahlInReiheUnterschritten
        {
            get { return Resources.RS_ModulanzahlInReiheUnterschritten; }
        }
        public static string StranganzahlUeberschritten
        {
            get { return Resources.RS_StranganzahlUeberschritten; }
        }

        /// <summary>
        /// The key here is RS_StraengeWRUeberschritten, not a key built from the property name, so
        /// a search for the property name in the resources finds nothing.
        /// </summary>
        public static string StranganzahlWRUeberschritten
        {
            get { return Resources.RS_StraengeWRUeberschritten; }
        }

        /// <summary>
        /// This property and the next read keys named RS_AnzahlWR..., not keys named after the
        /// Modulanzahl... property names.
        /// </summary>
        public static string ModulanzahlWRUeberschritten
        {
            get { return Resources.RS_AnzahlWRUeberschritten; }
        }

        public static string ModulanzahlWRUnterschriten
        {
            get { return Resources.RS_AnzahlWRUnterschritten; }
        }

        public static string ModulanzahlUeberschritten
        {
            get { return Resources.RS_ModulanzahlUeberschritten; }
        }

        public static string ModulanzahlUnterschritten
        {
            get { return Resources.RS_ModulanzahlUnterschritten; }
        }

        public static string SchieflastUeberschritten
        {
            get { return Resources.RS_DiePhasendifferenzZwischenDenWechselrichternSchieflastUeberschreitetDasMaximum; }
        }

        /// <summary>
        /// The text behind this property is stored under
        /// RS_ModulanzahlUngleichVerschalteterModulanzahl, a key named differently from the
        /// property.
        /// </summary>
        public static string ModulabgleichNotwendig
        {
            get { return Resources.RS_ModulanzahlUngleichVerschalteterModulanzahl; }
        }

        public static string TrafoNotwendig
        {
            get { return Resources.RS_DasPVModulIstNurFuerWechselrichterMitTrafoGeeignetSieHabenEinenTrafolosenWechselrichterAusgewaehlt; }
        }

        public static string PraesentationNichtErzeugt
        {
            get { return Resources.RS_DiePraesentationKannNichtErzeugtWerden; }
        }

        public static string WechselrichterNichtImportiert
        {
            get { return Resources.RS_DieWechselrichterKoennenNichtImportiertWerden; }
        }

        public static string PVModuleNichtImportiert
        {
            get { return Resources.RS_DiePVModuleKoennenNichtImportiertWerden; }
        }

        public static string TarifeNichtUebernommen
        {
            get { return Resources.RS_TarifeNichtUebernommen; }
        }

        public static string EinspeisetarifeNichtUebernommen
        {
            get { return Resources.RS_EinspeisetarifeNichtUebernommen; }
        }

        public static string BezugstarifeNichtUebernommen
        {
            get { return Resources.RS_BezugstarifeNichtUebernommen; }
        }

        /// <summary>
        /// This key has no RS_ prefix, unlike most keys used here, so a search limited to RS_ keys
        /// misses it.
        /// </summary>
        public static string WRKeinenAuslegungsbereich
        {
            get { return Resources.DerWechselrichterHatKeinenPassendenAuslegungsbereich; }
        }

        public static string ModulanzahlZurueckgesetzt
        {
            get { return Resources.RS_ModulanzahlZurueckgesetzt; }
        }

        public static string ClusterNetzspannung
        {
            get { return Resources.RS_Meldung_ClusterNetzspannung; }
        }

        public static string ZusatzgeneratorNennspannung
        {
            get { return Resources.RS_Meldung_Zusatzgenerator_Netzspannung; }
        }

        public static string ClustersVerbrauch
        {
            get { return Resources.RS_Meldung_ClustersVerbrauch; }
        }

        public static string Batteriespannung
        {
            get { return Resources.RS_Meldung_Batteriespannung; }
        }

        public static string EinPhasigeSysteme
        {
            get { return Resources.RS_Meldung_1PhasigeSysteme; }
        }

        public static string DreiPhasigeSysteme
        {
            get { return Resources.RS_Meldung_3PhasigeSysteme; }
        }

        /// <summary>
        /// The property name refers to cluster count on three-phase systems, but the key is
        /// RS_Meldung_ZuVielCluster; the two names have to be matched by hand.
        /// </summary>
        public static string DreiPhasigeSystemeClusterAnzahl
        {
            get { return Resources.RS_Meldung_ZuVielCluster; }
        }

        public static string MultiClusterSysteme
        {
            get { return Resources.RS_Meldung_MultiClusterSysteme; }
        }

        public static string MaxLadeStrom
        {
            get { return Resources.RS_Meldung_MaxLadeStrom; }
        }

        public static string KeinVerbrauch
        {
            get { return Resources.RS_MeldungKeinVerbrauch; }
        }

        public static string XphasenZusatzgenerator
        {
            get { return Resources.RS_MeldungXphZusatzgenerator; }
        }

        /// <summary>
        /// The key identifier contains a non-ASCII letter, which C# permits in identifiers. A
        /// search that writes that letter as two ASCII characters will not find it.
        /// </summary>
        public static string ZusatzgeneratorNichtZulaessig
        {
            get { return Resources.RS_Meldung_ZusatzgeneratorNichtZulässig; }
        }

        public static string ZusatzgeneratorNichtEmpfohlen
        {
            get { return Resources.RS_Meldung_ZusatzgeneratorNichtEmpfohlen; }
        }

        public static string DreiPhasigerWRbeiEinphasgemNetz
        {
            get { return Resources.RS_Meldung_DreiPhasigerWRbeiEinphasigemNetz; }
        }

        public static string McBoxZuKlein
        {
            get { return Resources.RS_MeldungMcBoxZuKlein; }
        }

        public static string PVZuSILeistungZuGross
        {
            get { return Resources.RS_MeldungPVZuSILeistungZuGross; }
        }

        /// <summary>
        /// Figures that appear inside property names are not used by any code. The message text,
        /// including any number it states, comes only from the resource entry.
        /// </summary>
        public static string ProkWSI2kWhBatterie
        {
            get { return Resources.RS_MeldungProKWSunnyIslandSolltenMindestenZweiKWhBatterieenergie; }
        }

        /// <summary>
        /// The figure in this property name and the figure in its key name are different. What the
        /// user reads is whatever the RS_MeldungProKWpPVLeistung... entry holds.
        /// </summary>
        public static string ProkWPVLeistung5kWhBatterieEnergie
        {
            get { return Resources.RS_MeldungProKWpPVLeistungWerdenMindestens48KWhBatterieenergie; }
        }

        public static string Kapazitaetsdifferenz
        {
            get { return Resources.RS_MeldungDieMaximalZulaessigeKapazitaetsdifferenz; }
        }

        public static string ZusatzgeneratorStromnichtEmpfohlen
        {
            get { return Resources.RS_MeldungDerEingegebeneGeneratorstromLiegtNichtIm; }
        }

        public static string DreiBatterienParallel
        {
            get { return Resources.RS_MeldungEsDuerfenNichtMehrAlsDreiBatteriestraengeParallel; }
        }

        public static string ParallSchaltungSIZuViel
        {
            get { return Resources.RS_MeldungDieAnzahlDerParallelGeschaltetenBatteriewechselrichter; }
        }

        public static string AnzahlSI2Phasig
        {
            get { return Resources.RS_Meldung_Anzahl2Phasig; }
        }

        public static string FalschesNetzSI
        {
            get { return Resources.RS_MeldungDerAusgewaehlteBatteriewechselrichterKannNichtInEinem; }
        }

        public static string McBoxnurmitMcSI
        {
            get { return Resources.RS_MeldungIstNichtMitDerGewaehltenMCBoxEinsetzbar; }
        }

        /// <summary>
        /// This property is the only one here whose name starts with a lowercase letter. Its key,
        /// like the one on WRKeinenAuslegungsbereich, has no RS_ prefix.
        /// </summary>
        public static string onlyTwoExits
        {
            get { return Resources.BeiEinzelsystemenKannNurEinLastabwurfDefiniertWerden; }
        }

        /// <summary>
        /// The key RS_KeineFunktion is shorter and more general than the property name, so other
        /// code could reference the same key with a different meaning.
        /// </summary>
        public static string KeineExponentialFunktion
        {
            get { return Resources.RS_KeineFunktion; }
        }

        /// <summary>
        /// The tariff check properties from here on mostly use keys close to their property names,
        /// although the key wording (Bitte...Pruefen) differs from the property wording
        /// (BittePruefenSie...).
        /// </summary>
        public static string BittePruefenSieDenEinspeisetarif
        {
            get { return Resources.RS_BitteEinspeisetarifPruefen; }
        }

        public static string BitteEinspeisetarifAuswaehlen
        {
            get { return Resources.RS_BitteEinspeisetarifAuswaehlen; }
        }

        public static string BittePruefenSieDenBezugstarif
        {
            get { return Resources.RS_BitteBezugstarifPruefen; }
        }

        public static string BittePruefenSieInbetriebnahme
        {
            get { return Resources.RS_BitteInbetriebnahmePruefen; }
        }

        public static string BittePruefenSieEinspeisetarifAuszahlungsGueltigkeit
        {
            get { return Resources.RS_BittePruefenSieEinspeisetarifAuszahlungsGueltigkeit; }
        }

        public static string BittePruefenSieEinspeisetarifAnwendungsGueltigkeit
        {
            get { return Resources.RS_BittePruefenSieEinspeisetarifAnwendungsGueltigkeit; }
        }

        public static string BittePruefenSieKlimadaten
        {
            get { return Resources.RS_BitteKlimadatenPruefen; }
        }

        /// <summary>
        /// Like every property in the class, this one has no setter. Messages can be changed only
        /// through the resources, not from calling code.
        /// </summary>
        public static string PhotoplanNichtMehrKonsistent
        {
            get { return Resources.RS_PhotoplanNichtMehrKonsistent; }
        }
    }
}
