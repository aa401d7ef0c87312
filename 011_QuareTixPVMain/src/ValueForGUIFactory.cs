/*
 * Builds a preconfigured ValueForGui<T> for a GUI value id, with its label delegates, allowed
 * range, unit and default value. GenerateValueForGUI compares the Guid against the GUIValueIds
 * fields in a single if/else chain. The first match returns a new object, and any other id yields
 * null. The factory keeps no state, so each call returns a separate instance that the caller owns
 * and may change freely. The generic argument only matters where a default Value is set, because
 * that literal is converted to T at call time.
 */
using System;
using QuareTix.Simulation;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Windows.Forms;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// Only the static GenerateValueForGUI method is shown, and it reads no instance data. Callers
    /// therefore use the class by its type name. New ids are handled by adding a branch to that
    /// method's chain, not by registering them anywhere else.
    /// </summary>
    public class ValueForGUIFactory
    {
        /// <summary>
        /// T is chosen by the caller and must match the kind of default given in the matching
        /// branch. Each default goes through Convert.ChangeType(x, typeof(T)). With T = double, the
        /// literal 30 for Neigung becomes 30.0. With T = int, the 0.8 default of
        /// MinimalerDimensionierungsfaktor is rounded by Convert to 1. DateTime.Today, and strings
        /// such as "min", convert only to types Convert supports for them, so a mismatched T throws
        /// at the call. Branches that set no Value perform no conversion and work with any T.
        /// </summary>
        public static ValueForGui<T> GenerateValueForGUI<T>(Guid Id)
        {
            // Guid equality compares values, and the first matching branch wins, so shared ids
            // must be tested in one condition (SOC1||SOC3, ULade1..3). Each lambda ignores its
            // argument and reads its resource only when invoked, not when the object is built. Two
            // percentage conventions coexist. Entries with Quantity.Prozent hold fractions (0.8
            // for 80, Min 0.2), while entries that set only UnitText "%" hold whole numbers
            // (Deckungsrate 65 within 55..85). Temperatures use Unit.Celsius with
            // Quantity.Temperatur instead of UnitText. Power entries with Quantity.Leistung are
            // plain products, such as NominalPower 2 * 1000 = 2000 with Max 1200 * 1000 =
            // 1,200,000.
            if (Id == GUIValueIds.ProjektTitel)
                return new ValueForGui<T>(_ => Resources.RS_Projekttitel) { Id = Id };
            else if (Id == GUIValueIds.Projektnummer)
                return new ValueForGui<T>(_ => Resources.RS_Angebotsnummer) { Id = Id };
            else if (Id == GUIValueIds.BearbeiterIn)
                return new ValueForGui<T>(_ => Resources.RS_BearbeiterIn) { Id = Id };
            else if (Id == GUIValueIds.InbetriebnahmeDatum)
                return new ValueForGui<T>(_ => Resources.RS_DatumInbetriebnahme,
                                          _=>Resources.RS_Inbetriebnahme) { Id = Id , Value = (T)Convert.ChangeType(DateTime.Today,typeof(T))};
            else if (Id == GUIValueIds.Projektbeschreibung)
                return new ValueForGui<T>(_=>Resources.RS_Projektbeschreibung) { Id = Id };
            else if (Id == GUIValueIds.Projektabbildung)
                return new ValueForGui<T>(_=>Resources.RS_Projektabbildung) { Id = Id };
            else if (Id == GUIValueIds.KundenNr)
                return new ValueForGui<T>(_=>Resources.RS_Kundennummer,
                                          _=>Resources.RS_Kundennr) { Id = Id };
            else if (Id == GUIValueIds.Ansprechpartner)
                return new ValueForGui<T>(_=>Resources.RS_Ansprechpartner) { Id = Id };
            else if (Id == GUIValueIds.Unternehmen)
                return new ValueForGui<T>(_=>Resources.RS_Unternehmen) { Id = Id };
            else if (Id == GUIValueIds.Telefon)
                return new ValueForGui<T>(_=>Resources.RS_Telefon,
                                          _=>Resources.RS_Tel) { Id = Id };
            else if (Id == GUIValueIds.Telefax)
                return new ValueForGui<T>(_=>Resources.RS_Telefax,
                                          _=>Resources.RS_Fax) { Id = Id };
            else if (Id == GUIValueIds.Mail)
                return new ValueForGui<T>(_=>Resources.RS_Mail) { Id = Id };
            else if (Id == GUIValueIds.Plz)
                return new ValueForGui<T>(_=>Resources.RS_Postleitzahl) { Id = Id };
            else if (Id == GUIValueIds.Stadt)
                return new ValueForGui<T>(_=>Resources.RS_OrtBzwStadtInAdresse) { Id = Id };
            else if (Id == GUIValueIds.Bundesland)
                return new ValueForGui<T>(_=>Resources.RS_Bundesland) { Id = Id };
            else if (Id == GUIValueIds.Anschrift)
                return new ValueForGui<T>(_=>Resources.RS_Anschrift) { Id = Id };
            else if (Id == GUIValueIds.RoadAndNumber)
                return new ValueForGui<T>(_=>Resources.RS_Strasse) { Id = Id };
            else if (Id == GUIValueIds.Staat)
                return new ValueForGui<T>(_=>Resources.RS_Land) { Id = Id };
            else if (Id == GUIValueIds.Neigung)
                return new ValueForGui<T>(_=>Resources.RS_Neigung) { Id = Id, Min = 0, Max = 90, Value = (T)Convert.ChangeType(30, typeof(T)), UnitText = "°" };
            else if (Id == GUIValueIds.Einbausituation)
                return new ValueForGui<T>(_=>Resources.RS_Einbausituation) { Id = Id};
            else if (Id == GUIValueIds.Modulanzahl)
                return new ValueForGui<T>(_=>Resources.RS_Modulanzahl) { Id = Id , Min = 1, Max = 400, Value = (T)Convert.ChangeType(18, typeof(T)) };
            else if (Id == GUIValueIds.Ausrichtung)
                return new ValueForGui<T>(_=>Resources.RS_Ausrichtung) { Id = Id, Min = 0, Max = 360, UnitText = "°", Value = (T)Convert.ChangeType(180, typeof(T)) };
            else if (Id == GUIValueIds.MinimalerDimensionierungsfaktor)
                return new ValueForGui<T>(_=>Resources.RS_AbsolutesMinimumDesDimensionierungsfaktors,
                                          _=>Resources.RS_MinimalerDimensionierungsfaktor) { Id = Id, Min = 0.2, UnitText = "%", Value = (T)Convert.ChangeType(0.8, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.MaximalerDimensionierungsfaktor)
                return new ValueForGui<T>(_=>Resources.RS_AbsolutesMaximumDesDimensionierungsfaktors,
                                          _=>Resources.RS_MaximalerDimensionierungsfaktor) { Id = Id, Max = 4, UnitText = "%", Value = (T)Convert.ChangeType(1.2, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.MinimalerDimensionierungsfaktorRelativ)
                return new ValueForGui<T>(_=>Resources.RS_RelativesMinimumDesDimensionierungsfaktors,
                                          _=>Resources.RS_MinimalerDimensionierungsfaktor) { Id = Id, UnitText = "%", Value = (T)Convert.ChangeType(.9, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.MaximalerDimensionierungsfaktorRelativ)
                return new ValueForGui<T>(_=>Resources.RS_RelativesMaximumDesDimensionierungsfaktors,
                                          _=>Resources.RS_MaximalerDimensionierungsfaktor) { Id = Id, UnitText = "%", Value = (T)Convert.ChangeType(1.1, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.RelMaxUmpp)
                return new ValueForGui<T>(_=>Resources.RS_UeberschreitenDerMPPSpannungRelativesMaximum,
                                          _=>Resources.RS_UeberschreitenDerMPPSpannung) { Id = Id, Min = .1, UnitText = "%", Value = (T)Convert.ChangeType(.2, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.AbsMaxUmpp)
                return new ValueForGui<T>(_=>Resources.RS_UeberschreitenDerMPPSpannungAbsolutesMaximum,
                                          _=>Resources.RS_UeberschreitenDerMPPSpannung) { Id = Id, Max = 2, UnitText = "%", Value = (T)Convert.ChangeType(.4, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.RelMinUmpp)
                return new ValueForGui<T>(_=> Resources.RS_UnterschreitenDerMPPSpannungRelativesMinimum,
                                          _=>string.Empty) { Id = Id, Min = .1, UnitText = "%", Value = (T)Convert.ChangeType(.2, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.AbsMinUmpp)
                return new ValueForGui<T>(_=>Resources.RS_UnterschreitenDerMPPSpannungAbsolutesMinimum,
                                          _=>Resources.RS_UnterschreitenDerMPPSpannung) { Id = Id, Max = 2, UnitText = "%", Value = (T)Convert.ChangeType(.4, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.RelMaxStrom)
                return new ValueForGui<T>(_=>Resources.RS_UeberschreitenDesEingangsstromsRelativesMaximum,
                                          _=>Resources.RS_UeberschreitenDesEingangsstroms) { Id = Id, Min = .1, UnitText = "%", Value = (T)Convert.ChangeType(.2, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.AbsMaxStrom)
                return new ValueForGui<T>(_=>Resources.RS_UeberschreitenDesEingangsstromsAbsolutesMaximum,
                                          _=>Resources.RS_UeberschreitenDesEingangsstroms) { Id = Id, Max = 2, UnitText = "%", Value = (T)Convert.ChangeType(.4, typeof(T)), Quantity = Quantity.Prozent };
            else if (Id == GUIValueIds.TemperaturMinMPP)
                return new ValueForGui<T>(_=>Resources.RS_Temperatur) { Id = Id, Min = -20, Max = 100, Unit = Unit.Celsius, Quantity = Quantity.Temperatur, Value = (T)Convert.ChangeType(70, typeof(T)) };
            else if (Id == GUIValueIds.TemperaturMaxMPP)
                return new ValueForGui<T>(_=>Resources.RS_Temperatur) { Id = Id, Min = 0, Max = 66, Unit = Unit.Celsius, Quantity = Quantity.Temperatur, Value = (T)Convert.ChangeType(15, typeof(T)) };
            else if (Id == GUIValueIds.TemperaturULeer)
                return new ValueForGui<T>(_=>Resources.RS_Temperatur) { Id = Id, Min = -50, Max = 70, Unit = Unit.Celsius, Quantity = Quantity.Temperatur, Value = (T)Convert.ChangeType(-10, typeof(T)) };
            else if (Id == GUIValueIds.AnzahlPhasen)
                return new ValueForGui<T>(_ => Resources.RS_AnzahlPhasen) { Id = Id , Value = (T)Convert.ChangeType(3, typeof(T))};
            else if (Id == GUIValueIds.Einstrahlung)
                return new ValueForGui<T>(_=>Resources.RS_Einstrahlung) { Id = Id, Min = 100, Max = 1360, UnitText = "W/m²", Value = (T)Convert.ChangeType(1000, typeof(T)) };
            else if (Id == GUIValueIds.AnzahlWRTypen)
                return new ValueForGui<T>(_=>Resources.RS_AnzahlUnterschiedlicherWechselrichtermodelle,
                                          _=>Resources.RS_AnzahlWRModelle) { Id = Id, Min = 1, Max = 4, Value = (T)Convert.ChangeType(2, typeof(T)) };
            else if (Id == GUIValueIds.Systemspannung)
                return new ValueForGui<T>(_=>Resources.RS_MaxSystemSpannung) { Id = Id, Min = 600, Max = 1500, UnitText = "V", Value = (T)Convert.ChangeType(1000, typeof(T)) };
            else if (Id == GUIValueIds.Schieflastwert)
                return new ValueForGui<T>(_=>Resources.RS_WertDerSchieflast,
                                          _=>Resources.RS_Schieflastwert) { Id = Id, Min = 1.5, Max = 6.0, UnitText = "kVA", Value = (T)Convert.ChangeType(4.6, typeof(T)) };
            else if(Id== GUIValueIds.KabelquerschnittString)
            return new ValueForGui<T>(_=>Resources.RS_KabelquerschnittDerStringleitung,
                                      _=>Resources.RS_Kabelquerschnitt) { Id = Id, Min = 2.5, Max = 25, UnitText = "mm²", Value = (T)Convert.ChangeType(4, typeof(T)) };
            else if(Id== GUIValueIds.KabelquerschnittDC)
            return new ValueForGui<T>(_=>Resources.RS_KabelquerschnittDerDCHauptleitung,
                                      _=>Resources.RS_Kabelquerschnitt) { Id = Id, Min = 4, Max = 150, UnitText = "mm²", Value = (T)Convert.ChangeType(4, typeof(T)) };
            else if(Id== GUIValueIds.KabelquerschnittAC)
            return new ValueForGui<T>(_=>Resources.RS_KabelquerschnittDerACHauptleitung,
                                      _=>Resources.RS_Kabelquerschnitt) { Id = Id, Min = 4, Max = 150, UnitText = "mm²", Value = (T)Convert.ChangeType(4, typeof(T)) };
            else if(Id== GUIValueIds.KabellaengeString)
            return new ValueForGui<T>(_=>Resources.RS_KabellaengeHinUndZurueck,
                                      _=>Resources.RS_Kabellaenge) { Id = Id, Min = 2, Max = 30, UnitText = "m", Quantity=Quantity.Laenge, Value = (T)Convert.ChangeType(0, typeof(T)) };
            else if(Id== GUIValueIds.KabellaengeDC)
            return new ValueForGui<T>(_=>Resources.RS_KabellaengeHinUndZurueck,
                                      _=>Resources.RS_Kabellaenge) { Id = Id, Min = 1, Max = 72, UnitText = "m", Quantity=Quantity.Laenge, Value = (T)Convert.ChangeType(0, typeof(T)) };
            else if(Id== GUIValueIds.KabellaengeAC)
            return new ValueForGui<T>(_=>Resources.RS_KabellaengeHinUndZurueck,
                                      _=>Resources.RS_Kabellaenge) { Id = Id, Min = 12, Max = 180, UnitText = "m", Quantity=Quantity.Laenge, Value = (T)Convert.ChangeType(0, typeof(T)) };
            else if(Id== GUIValueIds.Gesamtverlust)
            return new ValueForGui<T>(_=>Resources.RS_MaxGesamtverlustBeiSTC,
                                      _=>Resources.RS_Gesamtverlust) { Id = Id, Min = 0.004, Max = 0.04, UnitText = "%", Quantity=Quantity.Prozent};
            else if (Id == GUIValueIds.Netzspannung)
                return new ValueForGui<T>(_ => Resources.RS_Netzspannung) { Id = Id, Min = 207, Max = 253, UnitText = "V", Value = (T)Convert.ChangeType(230, typeof(T)) };
            else if (Id == GUIValueIds.Deckungsrate)
                return new ValueForGui<T>(_=>Resources.RS_SolareDeckungsrate) { Id = Id, Min = 55, Max = 85, UnitText = "%", Value = (T)Convert.ChangeType(65, typeof(T)) };
            else if (Id == GUIValueIds.Verbrauch)
                return new ValueForGui<T>() { Id = Id, Min = 0, Max = 60000, UnitText = "Wh", Value = (T)Convert.ChangeType(5000, typeof(T)) };
            else if (Id == GUIValueIds.GewuenschteGeneratorleistung)
                return new ValueForGui<T>(_=>Resources.RS_GewuenschteGeneratorleistung,
                                          _=>Resources.RS_GewuenschteGeneratorleistung,
                                          _=>Resources.RS_kWp) { Id = Id, Min = 0.5, Max = 60, Value = (T)Convert.ChangeType(5, typeof(T)) };
            else if(Id== GUIValueIds.ProzentualeVerschattung)
            return new ValueForGui<T>(_=>Resources.RS_Verschattung) { Id = Id, Min = 0, Max = 100, UnitText = "%" };
            else if(Id== GUIValueIds.LeistungNachJahr1)
            return new ValueForGui<T>(_=>Resources.RS_VerbleibendeLeistungNach) { Id = Id, Min = 10, Max = 110, Value = (T)Convert.ChangeType(20, typeof(T)) };
            else if(Id== GUIValueIds.LeistungNachJahr2)
            return new ValueForGui<T>(_=>Resources.RS_VerbleibendeLeistungNach) { Id = Id, Min = 10, Max = 110, Value = (T)Convert.ChangeType(1,typeof(T)) };
            else if (Id == GUIValueIds.Verlust1)
                return new ValueForGui<T>() { Id = Id, Min = 0, Max = 100, UnitText = "%", Value = (T)Convert.ChangeType(100, typeof(T)) };
            else if (Id == GUIValueIds.Verlust2)
                return new ValueForGui<T>() { Id = Id, Min = 0, Max = 100, UnitText = "%", Value = (T)Convert.ChangeType(100, typeof(T)) };
            else if(Id== GUIValueIds.Aufstaenderungswinkel)
            return new ValueForGui<T>(_=>Resources.RS_Aufstaenderungswinkel) { Id = Id, Min = 0, Max = 45, UnitText = "°" };
            else if(Id== GUIValueIds.WinkelZumDach)
            return new ValueForGui<T>(_=>Resources.RS_OrientierungZumDach) { Id = Id, Min = 0, Max = 60, UnitText = "°" };
            else if(Id== GUIValueIds.Time1)
            return new ValueForGui<T>() { Id = Id, UnitText = "min", Value = (T)Convert.ChangeType("min", typeof(T)) };
            else if(Id== GUIValueIds.Time2)
            return new ValueForGui<T>() { Id = Id, UnitText = "hh:mm", Value = (T)Convert.ChangeType("hh:mm", typeof(T)) };
            else if(Id== GUIValueIds.SOC1||Id== GUIValueIds.SOC3)
            return new ValueForGui<T>() { Id = Id, Min = 10, Max = 100, UnitText = "%", Value = (T)Convert.ChangeType(50, typeof(T)) };
            else if(Id== GUIValueIds.SOC2||Id== GUIValueIds.SOC4)
            return new ValueForGui<T>() { Id = Id, Min = 10, Max = 100, UnitText = "%", Value = (T)Convert.ChangeType(30, typeof(T)) };
            else if(Id== GUIValueIds.Generatorstrom)
            return new ValueForGui<T>() { Id = Id, Min = 0.1, Max = 1.5, UnitText = "x Inenn", Value = (T)Convert.ChangeType(1, typeof(T)) };
            else if(Id== GUIValueIds.Laststart)
            return new ValueForGui<T>() { Id = Id, Value = (T)Convert.ChangeType(true, typeof(T)) };
            else if(Id== GUIValueIds.StartLastschwelle)
            return new ValueForGui<T>() { Id = Id, Min = 2, Max = 20, UnitText = "x Inenn", Value = (T)Convert.ChangeType(3, typeof(T)) };
            else if(Id== GUIValueIds.StoppLastschwelle)
            return new ValueForGui<T>() { Id = Id, Min = 1, Max = 2, UnitText = "x Inenn", Value = (T)Convert.ChangeType(2, typeof(T)) };
            else if(Id== GUIValueIds.AnzahlBatWR)
            return new ValueForGui<T>() { Id = Id, Min = 1, Max = 10, Value = (T)Convert.ChangeType(3, typeof(T)) };
            else if(Id== GUIValueIds.AnzahlBatt)
            return new ValueForGui<T>() { Id = Id, Min = 1, Max = 15, Value = (T)Convert.ChangeType(6, typeof(T)) };
            else if(Id== GUIValueIds.AutonomieZeitVorgabe)
            return new ValueForGui<T>() { Id = Id, Min = 1, Max = 5, UnitText = "Tage", Value = (T)Convert.ChangeType(2, typeof(T)) };
            else if(Id== GUIValueIds.Auslegungsfenster)
            return new ValueForGui<T>() { Id = Id };
            else if(Id== GUIValueIds.KapitalzinsOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 15, UnitText = "%", Value = (T)Convert.ChangeType(4, typeof(T)) };
            else if(Id== GUIValueIds.PreissteigerungOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 10, UnitText = "%" };
            else if(Id== GUIValueIds.ArbeitskostenOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 10 };
            else if(Id== GUIValueIds.BrennstoffkostenOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 10 };
            else if(Id== GUIValueIds.KabelkostenOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 10 };
            else if(Id== GUIValueIds.SonstigeKostenOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 10 };
            else if(Id== GUIValueIds.BetrachtungszeitraumOffGrid)
            return new ValueForGui<T>() { Id = Id, Min = 0, Max = 30, Value = (T)Convert.ChangeType(20, typeof(T)) };
            else if(Id== GUIValueIds.Lastabwurf)
            return new ValueForGui<T>() { Id = Id };
            else if(Id== GUIValueIds.HasManuelleLeistungsEingabe)
            return new ValueForGui<T>() { Id = Id };
            else if(Id== GUIValueIds.Leistungseingabe)
            return new ValueForGui<T>() { Id = Id, Min = 80, Max = 3000, Value = (T)Convert.ChangeType(1000, typeof(T)), Quantity = Quantity.Leistung };
            else if(Id== GUIValueIds.BatterieschonbetriebTime1Stufe1)
            return new ValueForGui<T>() { Id = Id, UnitText = "min", Value = (T)Convert.ChangeType("min", typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebTime1Stufe2)
            return new ValueForGui<T>() { Id = Id, UnitText = "min", Value = (T)Convert.ChangeType("min", typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebTime2Stufe1)
            return new ValueForGui<T>() { Id = Id, UnitText = "hh:mm", Value = (T)Convert.ChangeType("hh:mm", typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebTime2Stufe2)
            return new ValueForGui<T>() { Id = Id, UnitText = "hh:mm", Value = (T)Convert.ChangeType("hh:mm", typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebSOCStufe1)
            return new ValueForGui<T>() { Id = Id, Min = 10, Max = 95, UnitText = "%", Value = (T)Convert.ChangeType(20, typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebSOCStufe2)
            return new ValueForGui<T>() { Id = Id, Min = 10, Max = 95, UnitText = "%", Value = (T)Convert.ChangeType(15, typeof(T)) };
            else if(Id== GUIValueIds.BatterieschonbetriebSOCStufe3)
            return new ValueForGui<T>() { Id = Id, Min = 10, Max = 95, UnitText = "%", Value = (T)Convert.ChangeType(10, typeof(T)) };
            else if(Id== GUIValueIds.CalculateLadeMax)
            return new ValueForGui<T>() { Id = Id, Value = (T)Convert.ChangeType(true, typeof(T)) };
            else if(Id== GUIValueIds.ILadeMaxProzent)
            return new ValueForGui<T>() { Id = Id, Min = 80, Max = 100, UnitText = "%", Value = (T)Convert.ChangeType(80, typeof(T)) };
            else if(Id== GUIValueIds.SUseStandardLoadValues)
            return new ValueForGui<T>() { Id = Id, Value = (T)Convert.ChangeType(true, typeof(T)) };
            else if(Id== GUIValueIds.TLade1)
            return new ValueForGui<T>() { Id = Id, Min = 3600, Max = 10800, UnitText = "Sekunden", Value = (T)Convert.ChangeType(7200, typeof(T)) };
            else if(Id== GUIValueIds.TLade2)
            return new ValueForGui<T>() { Id = Id, Min = 7200, Max = 28800, UnitText = "Sekunden", Value = (T)Convert.ChangeType(27000, typeof(T)) };
            else if(Id== GUIValueIds.TLade3)
            return new ValueForGui<T>() { Id = Id, Min = 21600, Max = 108000, UnitText = "Sekunden", Value = (T)Convert.ChangeType(54000, typeof(T)) };
            else if(Id== GUIValueIds.ULade1||Id== GUIValueIds.ULade2||Id== GUIValueIds.ULade3)
            return new ValueForGui<T>() { Id = Id, Min = 2.1, Max = 2.4, UnitText = "Volt pro Zelle", Value = (T)Convert.ChangeType(2.4, typeof(T)) };
            else if(Id== GUIValueIds.ULadeFloat)
            return new ValueForGui<T>() { Id = Id, Min = 2.1, Max = 2.4, UnitText = "Volt pro Zelle", Value = (T)Convert.ChangeType(2.25, typeof(T)) };
            else if(Id== GUIValueIds.Zyklus2)
            return new ValueForGui<T>() { Id = Id, Min = 12, Max = 90, UnitText = "Tag", Value = (T)Convert.ChangeType(14, typeof(T)) };
            else if(Id== GUIValueIds.Zyklus3)
            return new ValueForGui<T>() { Id = Id, Min = 30, Max = 360, UnitText = "Tag", Value = (T)Convert.ChangeType(180, typeof(T)) };
            else if(Id== GUIValueIds.Verschiebefaktor)
            return new ValueForGui<T>(_=>Resources.RS_Verschiebefaktor) { Id = Id, Min = 0, Max = 1, Value = (T)Convert.ChangeType(1, typeof(T)) };
            else if(Id== GUIValueIds.ProzentualeAbregelung)
            return new ValueForGui<T>(_=>Resources.RS_ProzentualeAbregelung) { Id = Id, Min = 0.1, Max = 1, Value = (T)Convert.ChangeType(0.7, typeof(T)), Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.CO2kWh)
            return new ValueForGui<T>(_=>Resources.RS_SpezifischeCO2EinsparungdurchPV) { Id = Id, Value = (T)Convert.ChangeType(600, typeof(T)), Min = 200, Max = 900, UnitText = "kWh/t" };
            else if(Id== GUIValueIds.MeteoFile)
            return new ValueForGui<T>(_=>Resources.RS_Klimadaten) { Id = Id, Value = (T)Convert.ChangeType(ProgramConfiguration.ConfigInfo.MeteoDefaultPath, typeof(T)) };
            else if(Id== GUIValueIds.MeteoName3D)
            return new ValueForGui<T>(_=>Resources.RS_Klimadaten) { Id = Id, Value = (T)Convert.ChangeType("3_10_E_48_N", typeof(T)) };
            else if(Id== GUIValueIds.VerlusteDurchSpektrumsAbweichung)
            return new ValueForGui<T>(_=>Resources.RS_Abweichung_vom_Standardspektrum) { Id = Id, Value = (T)Convert.ChangeType(.01, typeof(T)), Min = .0001, Max = 0.1 , Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.MismatchHersteller)
            return new ValueForGui<T>(_=>Resources.RS_Leistungsverluste_durch_Mismatch) { Id = Id, Value = (T)Convert.ChangeType(.02, typeof(T)), Min = .0001, Max = 0.1 , Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.VerlusteInDioden)
            return new ValueForGui<T>(_=>Resources.RS_Leistungsverluste_in_Dioden) { Id = Id, Value = (T)Convert.ChangeType(.005, typeof(T)), Min = 0, Max = 0.1 , Quantity=Quantity.Prozent};
            else if(Id== GUIValueIds.Verschmuzung)
            return new ValueForGui<T>(_=>Resources.RS_Verluste_Verschmutzung_der_PV_Module) { Id = Id, Value = (T)Convert.ChangeType(0d, typeof(T)), Min = 0, Max = 0.5, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.Albedo)
            return new ValueForGui<T>(_=>Resources.RS_Albedo) { Id = Id, Value = (T)Convert.ChangeType(0.2, typeof(T)), Min = 0.0, Max = 1.0 , Quantity=Quantity.Prozent};
            else if(Id== GUIValueIds.BatteryCompany)
            return new ValueForGui<T>(_=>Resources.RS_Unternehmen) { Id = Id, Value = (T)Convert.ChangeType(string.Empty, typeof(T)) };
            else if(Id== GUIValueIds.BatterySystemName)
            return new ValueForGui<T>(_=>Resources.RS_Batteriesystem) { Id = Id, Value = (T)Convert.ChangeType(string.Empty, typeof(T)) };
            else if(Id== GUIValueIds.NumberOfBatteriesParrallel)
            return new ValueForGui<T>(_=>Resources.RS_Anzahl_Batteriestränge) { Id = Id, Value = (T)Convert.ChangeType(1, typeof(T)), Min = 1, Max = 4 };
            else if(Id== GUIValueIds.BatteryVoltage)
            return new ValueForGui<T>(_=>Resources.RS_Batteriesystemspannung_DC) { Id = Id, Value = (T)Convert.ChangeType(24, typeof(T)), Min = 24, Max = 360, Quantity=Quantity.Spannung};
            else if(Id== GUIValueIds.NominalPower)
            return new ValueForGui<T>(_=>Resources.RS_Nennleistung) { Id = Id, Value = (T)Convert.ChangeType(2 * 1000, typeof(T)), Min = 0, Max = 1200 * 1000, Quantity=Quantity.Leistung };
            else if(Id== GUIValueIds.MaxCharge)
            return new ValueForGui<T>(_=>Resources.RS_LadeleistungMax) { Id = Id, Value = (T)Convert.ChangeType(2.2 * 1000, typeof(T)), Min = 0, Max = 1200 * 1000, Quantity=Quantity.Leistung };
            else if(Id== GUIValueIds.MaxDischarge)
            return new ValueForGui<T>(_=>Resources.RS_EntLadeleistungMax) { Id = Id, Value = (T)Convert.ChangeType(2.2 * 1000, typeof(T)), Min = 0, Max = 1200 * 1000, Quantity=Quantity.Leistung };
            else if(Id== GUIValueIds.MaxSoc)
            return new ValueForGui<T>(_=>Resources.RS_MaxSOC) { Id = Id, Value = (T)Convert.ChangeType(.95, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.MinSoc)
            return new ValueForGui<T>(_=>Resources.RS_MinSOC) { Id = Id, Value = (T)Convert.ChangeType(.6, typeof(T)), Min = 0, Max = .9, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocMin)
            return new ValueForGui<T>(_=>Resources.RS_MinSOC) { Id = Id, Value = (T)Convert.ChangeType(.2, typeof(T)), Min = 0.0, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocBoostStart)
            return new ValueForGui<T>(_=>Resources.RS_SOC) { Id = Id, Value = (T)Convert.ChangeType(.8, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocBoostEnd)
            return new ValueForGui<T>(_=>Resources.RS_SOC) { Id = Id, Value = (T)Convert.ChangeType(.9, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocFloatStart)
            return new ValueForGui<T>(_=>Resources.RS_SOC) { Id = Id, Value = (T)Convert.ChangeType(.96, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocFullEnd)
            return new ValueForGui<T>(_=>Resources.RS_SOC) { Id = Id, Value = (T)Convert.ChangeType(.97, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.SocEqualEnd)
            return new ValueForGui<T>(_=>Resources.RS_SOC) { Id = Id, Value = (T)Convert.ChangeType(1, typeof(T)), Min = 0.1, Max = 1, Quantity=Quantity.Prozent };
            else if(Id== GUIValueIds.DauerBoost)
            return new ValueForGui<T>(_=>Resources.RS_Zeit) { Id = Id, Value = (T)Convert.ChangeType(2, typeof(T)), Min = 1, Max = 10, Quantity=Quantity.Zeit };
            else if(Id== GUIValueIds.DauerFull)
            return new ValueForGui<T>(_=>Resources.RS_Zeit) { Id = Id, Value = (T)Convert.ChangeType(5, typeof(T)), Min = 1, Max = 30, Quantity=Quantity.Zeit };
            else if(Id== GUIValueIds.DauerEqualisation)
            return new ValueForGui<T>(_=>Resources.RS_Zeit) { Id = Id, Value = (T)Convert.ChangeType(10, typeof(T)), Min = 1, Max = 30, Quantity=Quantity.Zeit };
            else if(Id== GUIValueIds.ZyklusFull)
            return new ValueForGui<T>(_=>Resources.RS_Zeit) { Id = Id, Value = (T)Convert.ChangeType(14, typeof(T)), Min = 7, Max = 90, Quantity=Quantity.Zeit };
            else if(Id== GUIValueIds.ZyklusEqualisation)
            return new ValueForGui<T>(_=>Resources.RS_Zeit) { Id = Id, Value = (T)Convert.ChangeType(180, typeof(T)), Min = 30, Max = 360, Quantity=Quantity.Zeit };
            else if(Id== GUIValueIds.AnzPVModuleGes)
            return new ValueForGui<T>(_ => Resources.RS_Modulanzahl) { Id = Id, Min = 0, Max = 100, Value = (T)Convert.ChangeType(0, typeof(T)) };
            else if(Id== GUIValueIds.AnzPVModuleUnverschaltet)
            return new ValueForGui<T>(_=>Resources.RS_AnzPVModuleUnverschaltet) { Id = Id, Min = 0, Max = 100, Value = (T)Convert.ChangeType(0, typeof(T)) };
            else if(Id== GUIValueIds.AnzBelegterFL)
            return new ValueForGui<T>(_=>Resources.RS_AnzBelegterFL) { Id = Id, Min = 0, Max = 7, Value = (T)Convert.ChangeType(0, typeof(T)) };

            // Reached only when no branch matched the id, including Guid.Empty and ids added to
            // GUIValueIds without a branch here. Callers receive null rather than an exception, so
            // they must check the result before using it.
            return null;
        }
    }
}
