using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.PvField;


namespace QuareTix.PV.Main.Inverter
{
    public class MppGrenzen
    {
        #region Membervariablen

        /// <summary>
        /// Grenzwerte für den Verschaltungsbereich
        /// </summary>
        private readonly VerschaltungsGrenzen _data;

        /// <summary>
        /// Die Parameter Auflistung für die Berechnung der Begrenzungen.
        /// </summary>
        private readonly MppGrenzenDTO tcv;

        /// <summary>
        /// Einsatz zum Berechnen von <see cref="ULeer"/>
        /// </summary>
        private readonly double _relmaxfaktor;

        /// <summary>
        /// Einsatz zum Berechnen des <see cref="AbsMaxInReihe"/> und <see cref="RelMaxInReihe"/>
        /// </summary>
        private readonly double _relmaxmppuErhoehung;

        /// <summary>
        /// Einsatz zum Berechnen des <see cref="AbsMinInReihe"/> und <see cref="RelMinInReihe"/>
        /// </summary>
        private readonly double _relminmppufaktor;

        #endregion

        #region Konstruktoren

        public MppGrenzen(MppGrenzenDTO data)
        {
            tcv = data;

            ModelClass.Instance.PvFieldData.L_Daten_Modulwahl_alt = data.Modul.ID;

            ModelClass.Instance.PvFieldData.Modulflaeche = data.Area;
            var minmax = ModelClass.Instance.InverterData.Verschaltungsgrenzen;
            ModelClass.Instance.PvFieldData.Tleer = minmax.TleerU.Value;
            ModelClass.Instance.PvFieldData.Gleer = minmax.GLeerU.Value;
            ModelClass.Instance.PvFieldData.TMaxMp = minmax.TmaxMppU.Value;
            ModelClass.Instance.PvFieldData.GMaxMp = minmax.GMaxMppU.Value;
            ModelClass.Instance.PvFieldData.GMinMp = minmax.GMinMppU.Value;
            ModelClass.Instance.PvFieldData.TMinMp = minmax.TminMppU.Value;
            _relmaxfaktor = ModelClass.Instance.PvFieldData.AlphaU;
            _relmaxmppuErhoehung = ModelClass.Instance.PvFieldData.KU;
            _relminmppufaktor = ModelClass.Instance.PvFieldData.BetaU;
            _data = minmax;
        }

        #endregion

        #region Verschaltungsgrenzen Max

        /// <summary>
        /// Maximale Modulanzahl für die im Inverter liegenden Grenzwerte.
        /// </summary>
        public int AbsMaxAnzahlModuleProMpp { get { return ModuleCountForPower(_data.AbsMaxDimFaktor.Value); } }
        /// <summary>
        /// Maximale Module in Reihe für die Leistungsgrenze, bereinigt um Verletzungen der DC-Grenzwerte im MPP.
        /// </summary>
        public int AbsMaxInReihe { get { return MaxInReihe(1.0 + _data.AbsMaxMppUFaktor.Value); } }

        #endregion

        #region Verschaltungsgrenzen Min
        public int AbsMinInReihe { get { return MinInReihe(1.0 - _data.AbsMinMppUFaktor.Value); } }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int StringCountTrimm(int val)
        {
            int res = 1;

            // Wenn Anzahl MPP größer 3 ist, dann nur die oberen Verschaltungsvorschläge 
            // anzeigen, wenn diese größer als 15 sind.
            if (tcv.AnzahlMPP > 3)
            {
                if (val > 15)
                {
                    res = Math.Max(res, val - 15);
                }
            }

            return res;
        }

        #endregion
        #region Grenzen für Verschaltung

        /// <summary>
        /// Liste von allen möglichen Stringkombinationen.
        /// </summary>
        /// <param name="IsAbsolutesMax">
        /// Definiert die Maximalen Grenzen für die Inverterbelastung.
        /// <c>true</c> ==> Max. ist die Überdimensionierungsgrenze für den Inverter.
        /// <c>false</c> ==> Max. ist die Herstellerangebe des Wechselrichters.
        /// </param>
        /// <returns>Liste mit allen String-Kombinationen im positiven Bereich.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<int> StrangListe(bool IsAbsolutesMax)
        {
            return StrangListe(IsAbsolutesMax, false);
        }

        /// <summary>
        /// Liste von allen möglichen Stringkombinationen.
        /// </summary>
        /// <param name="IsAbsolutesMax">
        /// Definiert die Maximalen Grenzen für die Inverterbelastung.
        /// <c>true</c> ==> Max. ist die Überdimensionierungsgrenze für den Inverter.
        /// <c>false</c> ==> Max. ist die Herstellerangebe des Wechselrichters.
        /// </param>
        /// <param name="WithMinimum">
        /// Kürzt die Liste bei vielen MPP-Trackern auf die oberen Werte.
        /// </param>
        /// <returns>Liste mit allen String-Kombinationen.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<int> StrangListe(bool IsAbsolutesMax, bool WithMinimum)
        {
            var result = new List<int>();

            // Limit der verschaltbaren Strings.
            int strLimit = CalculateMaxStrings(IsAbsolutesMax);

            // Eine Zweiteilung der Stringliste anbieten, wenn Option gefordert.
            var startIndex = WithMinimum
                ? StringCountTrimm(strLimit)
                : 1;

            for (int i = startIndex; i <= strLimit; i++)
            {
                result.Add(i);
            }

            // bei symmetrischem Anschluss dürfen nur bestimmte Stringanzahlen genutzt werden
            if (tcv.Inverter.CanSymetricalConnection())
            {
                if (result.Contains(1))
                {
                    result.Remove(1);
                }
                // Ziffern bei Nummerbereich-Liste die nicht 2-exponential sind, entfernen
                for (int i = result.Count - 1; i >= 0; i--)
                {
                    var item = result[i];
                    if (Math.Log(item, 2) % 1 != 0)
                    {
                        result.Remove(item);
                    }
                }
            }

            return result;
        }

        #endregion

        /// <summary>
        /// Grenzwert für die Strings pro MPP.
        /// Natürlich nicht größer als Anzahl Module pro MPP.
        /// </summary>
        /// <param name="IsAbsolutesMax">
        /// Definiert die Maximalen Grenzen für die Inverterbelastung.
        /// <c>true</c> ==> Max. ist die Überdimensionierungsgrenze für den Inverter.
        /// <c>false</c> ==> Max. ist die Herstellerangebe des Wechselrichters.
        /// </param>
        /// <returns>Anzahl der sinnvollen Strings</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public int CalculateMaxStrings(bool IsAbsolutesMax)
        {
            double overdim = IsAbsolutesMax ? _data.AbsMaxIwr.Value : _data.RelMaxIwr.Value;

            return Math.Min(
                MaxStringsForCurrent(1.0 + overdim),
                Math.Floor(AbsMaxAnzahlModuleProMpp * 1.0 / AbsMinInReihe)
                ).ToInt();
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        private int MaxStringsForCurrent(double overdim)
        {
            double maxPower = (tcv.AnzahlMPP > 1) ? tcv.MppWrapper.MaxCurrent : tcv.Inverter.MaxCurrentDc;
            double val = Math.Floor(maxPower * overdim / tcv.Modul.StromImMpp());

            return val.ToInt();
        }

        /// <summary>
        /// Optimale Anzahl Module in Reihe bezogen auf die DC-Nennspannung.
        /// </summary>
        public int OptInReihe { get { return Math.Round(OptInReiheExakt).ToInt(); } }

        private double OptInReiheExakt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return tcv.Inverter.NominalVoltageDc / tcv.Modul.SpannungImMpp(); }
        }

        private int RelMaxAnzahlModuleProMpp
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return ModuleCountForPower(_data.RelMaxDimFaktor.Value); }
        }

        #region Common

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int MinInReihe(double overdim)
        {
            double minu = (tcv.MppWrapper.UmppMin / _relminmppufaktor) * overdim;
            var res = Convert.ToInt32(Math.Ceiling(minu));

            return res;
        }

        /// <summary>
        /// Prüfen, ob Anzahl Modul noch innerhalb der Modtultoleranz liegt.
        /// </summary>
        /// <param name="anzahlModule">
        /// Anzahl Module.
        /// </param>
        /// <returns>
        /// <c>true</c> Wertebereich ermitten.
        /// <c>false</c> nicht mehr erlaubt.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool IsToleranceAreaMpp(int anzahlModule)
        {
            bool value = anzahlModule <= AbsMaxAnzahlModuleProMpp;

            // Bei nur einem MPP-Tracker zusätzlich die Mindestleistung prüfen.
            return tcv.AnzahlMPP == 1
                   ? value && !(anzahlModule < Convert.ToInt32(Math.Ceiling(new WRGrenzen(tcv.Inverter).AbsMinLeistung / tcv.Modul.NennleistungInKw())))
                   : value;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public bool IsToleranceAreaRelMpp(int anzahlModule)
        {
            var value = anzahlModule <= RelMaxAnzahlModuleProMpp;
            return value;
        }

        #endregion

        #region Aktuelle Modulwerte

        [MethodImpl(MethodImplOptions.NoInlining)]
        public double ULeer()
        {
            return _relmaxfaktor * (1.0 + tcv.Modul.ErhoehungU0());
        }

        #endregion

        #region Relative Grenzen

        /// <summary>
        /// Maximale Modulanzahl für Dimensionierung.
        /// </summary>
        public int RelMaxInReihe { get { return MaxInReihe(1.0 + _data.RelMaxMppUFaktor.Value); } }

        public int RelMinInReihe { get { return MinInReihe(1.0 - _data.RelMinMppUFaktor.Value); } }

        #endregion

        [MethodImpl(MethodImplOptions.NoInlining)]
        private double MaxSystemSpannung()
        {
            double result = _data.IstMaxSystemSpannung ? _data.MaxSystemSpannung.Value : 0;
            if (tcv.Modul.MaxSystemspannung() == 0)
            {
                return result;
            }
            if (result == 0)
            {
                result = tcv.Modul.MaxSystemspannung();
            }
            else
            {
                result = Math.Min(tcv.Modul.MaxSystemspannung(), result);
            }

            return result;
        }


        [MethodImpl(MethodImplOptions.NoInlining)]
        private int ModuleCountForPower(double tolerance)
        {
            var cnt = Convert.ToInt32(Math.Floor(tcv.MppWrapper.MaxPower * tolerance / tcv.Modul.NennleistungInKw()));

            return cnt;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int MaxInReihe(double overdim)
        {
            int result = Convert.ToInt32(Math.Floor(tcv.Inverter.MaxInputVoltageDc / ULeer()));
            int limit2 = Convert.ToInt32(Math.Floor(overdim * tcv.MppWrapper.UmppMax / _relmaxmppuErhoehung));

            double sval = MaxSystemSpannung();

            // wenn es einen gültigen Wert für die Systemspannung gibt, dann 
            // die Maximalzahl aus der Systemspannung in den Wert einarbeiten.
            if (sval > 0)
            {
                int n3 = Convert.ToInt32(Math.Floor(sval / ULeer()));
                limit2 = Math.Min(limit2, n3);
            }

            return Math.Min(result, limit2);
        }

    }
}
