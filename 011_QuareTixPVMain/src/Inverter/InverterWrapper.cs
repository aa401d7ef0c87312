/*
 * InverterWrapper presents the columns of one inverter database record as converted values and
 * text for further use. It also builds a list of MppWrapper entries that merge the record's MPP
 * trackers into groups. The groups come from a ParallelEintrag: assigning Eintrag runs fillMpPs.
 * That method sorts the record's InvMPP rows by Postion. For each group it adds up current and
 * power and takes the voltage limits from the group's last tracker. MppAreEqual then compares the
 * merged entries pairwise. DbInverter and the list must exist before Eintrag is assigned, and the
 * two-argument constructor follows that order.
 */
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Nützliche Eigenschaftswerte aus der Datenbank zur Vereinfachung
    /// der Weiterverwendung
    /// </summary>
    public class InverterWrapper
    {
        /// <summary>
        /// Only ever assigned through the Eintrag setter, so every change rebuilds MppWrapperListe.
        /// It is iterated as groups of zero-based tracker positions.
        /// </summary>
        private ParallelEintrag parallelEintrag;
        private bool importChangedInverter = false;
        private Products_PVInvGridConn dbInverter;
        private List<MppWrapper> mppWrapperListe;
        

        public InverterWrapper(Products_PVInvGridConn inverter, ParallelEintrag aEintrag)
        {
            // The list must exist and DbInverter must be set before Eintrag is assigned, because
            // fillMpPs clears this list and reads DbInverter.InvMPP.
            MppWrapperListe = new List<MppWrapper>();
            DbInverter = inverter;
            // This assignment runs fillMpPs immediately, so the MPP list is filled once
            // construction is done.
            Eintrag = aEintrag;
            ImportChangedInverter = false;
        }

        /// <summary>
        /// Prüft, ob der Parallelbetrieb symmetrisch ausgeführt werden darf
        /// </summary>
        public bool CanSymetricalConnection()
        {
            // DimensioningRules holds UTF-8 encoded XML bytes; a record without them never allows
            // a symmetrical connection.
            if (DbInverter.DimensioningRules == null)
                return false;
            // Parsing sits outside the try block, so an exception from XElement.Parse reaches the
            // caller instead of becoming false.
            XElement X = XElement.Parse(Encoding.UTF8.GetString(DbInverter.DimensioningRules));
            try
            {
                // A missing element causes a NullReferenceException, and text other than "true" or
                // "false" (case-insensitive) causes a FormatException. Both are caught and yield
                // false.
                return Convert.ToBoolean(X.Element(ClientExtensions.SymetricalConnectionGroup).Value);
            }
            catch (Exception)
            {
                return false;
            }
        }

        public bool ImportChangedInverter
        {
            get { return importChangedInverter; }
            set { importChangedInverter = value; }
        }

        /// <summary>
        /// Eintrag stays null here and fillMpPs is not run, so the MPP list stays empty until
        /// Eintrag is assigned.
        /// </summary>
        public InverterWrapper(Products_PVInvGridConn inverter)
        {
            DbInverter = inverter;
            MppWrapperListe = new List<MppWrapper>();
            ImportChangedInverter = false;
        }

        /// <summary>
        /// Rückgabe der Inverter AC Power Leistung
        /// </summary>
        public Double AcPowerRating
        {
            get { return Convert.ToDouble(DbInverter.AC_PowerRating); }
        }

        /// <summary>
        /// Änderung des Wirkungsgrades des Wechselrichters abhängig von der eingestellten Spannung
        /// </summary>
        public Double ChangeOfEta
        {
            get { return Convert.ToDouble(DbInverter.ChangeOfEtaDependentOnVoltage); }
        }

        /// <summary>
        /// Firma des Wechselrichters
        /// </summary>
        public string Company
        {
            // Reads through the Company navigation property, so a record without a loaded company
            // throws here.
            get { return DbInverter.Company.Name; }
        }

        /// <summary>
        /// Datenbankobjekt "Products_PVInvGridConn"
        /// </summary>
        public Products_PVInvGridConn DbInverter
        {
            get { return dbInverter; }
            set { dbInverter = value; }
        }

        /// <summary>
        /// Anzahl der Eingangsstromkreise
        /// </summary>
        public Double DcInputCount
        {
            get { return Convert.ToDouble(DbInverter.DC_InputCount); }
        }

        /// <summary>
        /// Max. Leistung der eingehenden Gleichstrom
        /// </summary>
        public Double DcPowerRating
        {
            get { return Convert.ToDouble(DbInverter.DC_PowerRating); }
        }

        /// <summary>
        /// Datenbankeintrag für die Parallelminimierung
        /// </summary>
        public ParallelEintrag Eintrag
        {
            get { return parallelEintrag; }
            set
            {
                parallelEintrag = value;
                // Rebuilds the merged MPP list from the current DbInverter each time an entry is
                // assigned.
                fillMpPs();
            }
        }

        /// <summary>
        /// Einspeiseschwelle
        /// </summary>
        public Double FeedInFrom
        {
            get { return Convert.ToDouble(DbInverter.FeedInFrom); }
        }

        /// <summary>
        /// Prüft, ob der Wechselrichter parallelisiert werden muss
        /// </summary>
        public Boolean HasAnyParallelbetrieb
        {
            // True for both Parallelbetrieb and KeinParallelbetriebUndAlleMpp, that is, for every
            // mode except KeinParallelbetrieb.
            get { return !(ParallelMode == Parallelbetrieb.KeinParallelbetrieb); }
        }

        /// <summary>
        /// Id des Wechselrichters
        /// </summary>
        public Guid Id
        {
            get { return DbInverter.ID; }
        }

        /// <summary>
        /// Prüft, ob der Wechselrichter noch verfügbar ist
        /// </summary>
        public Boolean IsAvailable
        {
            get
            {
                // A null availability value converts to false.
                return Convert.ToBoolean(DbInverter.IsAvailable);
            }
        }

        /// <summary>
        /// Max. AC-Leistung des Wechselrichters als Text mit Beschreibung und Einheit
        /// </summary>
        public string MaxACLeistungsText
        {
            get
            {
                // Looks up the product field metadata named "MaxAC_Power". ElementAt(0) throws if
                // the attribute lists no such field.
                var fieldInfo = ProductFieldList.Where(a => a.FieldName.Equals("MaxAC_Power"));

                return string.Format("{0}: {1} {2}", fieldInfo.ElementAt(0).FieldDescription, MaxAcPower.Round(1), fieldInfo.ElementAt(0).FieldUnit);
            }
        }

        /// <summary>
        /// Scheinleistung (gerundete Nennleistung)
        /// </summary>
        public Double Scheinleistung
        {
            get
            {
                // The rated AC power itself, rounded to two places with the Round extension.
                return AcPowerRating.Round(2);
            }
        }

        public Double Wirkleistung
        {
            get
            {
                // Multiplies the rating by the AC grid's displacement factor from the shared model
                // singleton. For example, 10000 × 0.95 gives 9500. The call throws if the factor
                // has no value.
                return AcPowerRating * ModelClass.Instance.ACNetz.Verschiebefaktor.Value;
            }
        }

        /// <summary>
        /// Nennleistung des WR als Text
        /// </summary>
        public string LeistungAndUnit
        {
            get
            {
                var fieldInfo = ProductFieldList.Where(a => a.FieldName.Equals("AC_PowerRating"));

                // Only the unit is taken from the "AC_PowerRating" field metadata; the number
                // comes from the record.
                return string.Format("{0} {1}", AcPowerRating.Round(1), fieldInfo.ElementAt(0).FieldUnit);
            }
        }

        /// <summary>
        /// Prüft ob die MPP in Spannung und Strom gleich sind
        /// </summary>
        public Boolean MppAreEqual
        {
            get
            {
                // Compares every pair of entries with exact double equality. A list with zero or
                // one entry yields true.
                for (var i = 0; i < this.MppWrapperListe.Count - 1; i++)
                {
                    var mpp1 = this.MppWrapperListe[i];
                    for (var j = i + 1; j < this.MppWrapperListe.Count; j++)
                    {
                        var mpp2 = this.MppWrapperListe[j];
                        if (!mpp1.ValueEqual(mpp2)) return false;
                    }
                }
                return true;
            }
        }

        /// <summary>
        /// List der MPP
        /// </summary>
        public List<MppWrapper> MppWrapperListe
        {
            get { return mppWrapperListe; }
            set { mppWrapperListe = value; }
        }

        /// <summary>
        /// Wirkungsgrad bei Bezugspunkt Pmpp-100%
        /// </summary>
        public Double MatchingEtaMpp100
        {
            get
            {
                return Convert.ToDouble(DbInverter.MatchingEtaMPP100);
            }
        }

        /// <summary>
        /// Wirkungsgrad bei Bezugspunkt Pmpp-20%
        /// </summary>
        public Double MatchingEtaMpp20
        {
            get
            {
                return Convert.ToDouble(DbInverter.MatchingEtaMPP20);
            }
        }

        /// <summary>
        /// Wechselrichter Max. AC Power
        /// </summary>
        public Double MaxAcPower
        {
            get
            {
                return Convert.ToDouble(DbInverter.MaxAC_Power);
            }
        }

        /// <summary>
        /// Wechselrichter Max.Strom
        /// </summary>
        public Double MaxCurrentDc
        {
            get
            {
                return Convert.ToDouble(DbInverter.MaxCurrentDC);
            }
        }

        /// <summary>
        /// Wechselrichter Max. DC Power
        /// </summary>
        public Double MaxDcPower
        {
            get
            {
                return Convert.ToDouble(DbInverter.MaxDC_Power);
            }
        }

        /// <summary>
        /// Wechselrichter Maximale Eingangsspannung
        /// </summary>
        public Double MaxInputVoltageDc
        {
            get
            {
                return Convert.ToDouble(DbInverter.MaxInputVoltageDC);
            }
        }

        /// <summary>
        /// Name des Wechselrichters
        /// </summary>
        public string Name
        {
            get { return DbInverter.Name; }
        }

        /// <summary>
        /// Nachtverbrauch
        /// </summary>
        public Double NightConsumption
        {
            get
            {
                return Convert.ToDouble(DbInverter.NightConsumption);
            }
        }

        /// <summary>
        /// Nominale Spannung
        /// </summary>
        public Double NominalVoltageDc
        {
            get
            {
                return Convert.ToDouble(DbInverter.NominalVoltageDC);
            }
        }

        /// <summary>
        /// Anzahl der MPP-Tracker
        /// </summary>
        public int NumberOfMpPs
        {
            get
            {
                return Convert.ToInt32(DbInverter.Anzahl_MPP_Tracker);
            }
        }

        /// <summary>
        /// Anzahl der Netz Phasen
        /// </summary>
        public Int32 NumberOfPhases
        {
            get { return Convert.ToInt32(DbInverter.NumberOfPhases); }
        }

        public Parallelbetrieb ParallelMode
        {
            // Computed from the record on each access via the Parallelbetrieb extension method,
            // not stored.
            get { return DbInverter.Parallelbetrieb(); }
        }

        public List<ProductFieldInfo> ProductFieldList
        {
            get
            {
                // Reflection runs on every access, so each call of MaxACLeistungsText or
                // LeistungAndUnit looks the attribute up again.
                var type = DbInverter.GetObject().GetType();
                var attrs = (AlsavexProduct3Attribute)Attribute.GetCustomAttribute(type, typeof(AlsavexProduct3Attribute));
                // The runtime type of the database object must carry AlsavexProduct3Attribute,
                // otherwise attrs is null and the call throws.
                return attrs.GetFieldInfo();
            }
        }

        /// <summary>
        /// Standbyverbrauch
        /// </summary>
        public Double StandbyConsumption
        {
            get
            {
                return Convert.ToDouble(DbInverter.StandbyConsumption);
            }
        }

        /// <summary>
        /// Sondereinstellung Wechselrichter
        /// Name des Dokuments mit Sonderregeln, sonst leer
        /// </summary>
        public string SpecialDimensioningRulesDocName
        {
            // UpdatedBy is read as the name of the special rules document; null becomes an empty
            // string.
            get { return (DbInverter.UpdatedBy == null) ? string.Empty : DbInverter.UpdatedBy; }
        }

        public Boolean HasSpecialDimensioningRule
        {
            // The singular must appear without the plural, because "Spezial-Regeln" also contains
            // "Spezial-Regel". For example, "Spezial-Regel A" gives true and "Spezial-Regeln A"
            // gives false.
            get { return DbInverter.UpdatedBy != null && ((DbInverter.UpdatedBy.Contains("Spezial-Regel") && !DbInverter.UpdatedBy.Contains("Spezial-Regeln"))); }
        }

        public Boolean WithTransformer
        {
            // WithTransformer is nullable; .Value throws if the record has no value.
            get { return DbInverter.WithTransformer.Value; }
        }

        /// <summary>
        /// Compares four tracker limits of two raw InvMPP rows and ignores ID and position. It uses
        /// no instance state.
        /// </summary>
        public Boolean InvValueEqual(QuareTix.PV.Contracts.Model.InvMPP anObjToCompare, QuareTix.PV.Contracts.Model.InvMPP anObjToCompare2)
        {
            return anObjToCompare2.MaxCurrentPerMPP_Tracker == anObjToCompare.MaxCurrentPerMPP_Tracker &&
                   anObjToCompare2.U_MPP_Min == anObjToCompare.U_MPP_Min &&
                   anObjToCompare2.U_MPP_Max == anObjToCompare.U_MPP_Max &&
                   anObjToCompare2.MaxPowerPerMPP_Tracker == anObjToCompare.MaxPowerPerMPP_Tracker;
        }

        private void fillMpPs()
        {
            // Clearing first keeps a repeated Eintrag assignment from appending a second set of
            // entries.
            this.MppWrapperListe.Clear();
            // Positions in the entry index this sorted list from zero. A position past its end
            // makes ElementAt throw ArgumentOutOfRangeException.
            var sortedInvMPPitems = this.DbInverter.InvMPP.OrderBy<QuareTix.PV.Contracts.Model.InvMPP, int?>(a => a.Postion).Select(a => a).ToList();
            foreach (var groupItem in this.parallelEintrag)
            {
                // One merged MPP per group, so the list has as many entries as the parallel entry
                // has groups.
                MppWrapper magicMPP = new MppWrapper();
                foreach (var trackerPosition in groupItem)
                {
                    var invMppItem = sortedInvMPPitems.ElementAt(trackerPosition);
                    magicMPP.Id = invMppItem.ID;
                    // Current and power add up across the group. For example, two trackers of 12 A
                    // and 6000 W each give 24 A and 12000 W.
                    magicMPP.MaxCurrent += Convert.ToDouble(invMppItem.MaxCurrentPerMPP_Tracker);
                    magicMPP.MaxPower += Convert.ToDouble(invMppItem.MaxPowerPerMPP_Tracker);
                    // Voltage limits and Id are overwritten on each pass, so the group's last
                    // tracker wins. An empty group yields an all-zero entry with an empty Guid.
                    magicMPP.UmppMax = Convert.ToDouble(invMppItem.U_MPP_Max);
                    magicMPP.UmppMin = Convert.ToDouble(invMppItem.U_MPP_Min);
                }
                this.MppWrapperListe.Add(magicMPP);
            }
        }

        /// <summary>
        /// ParallelMode reports one of these three modes; HasAnyParallelbetrieb separates only
        /// KeinParallelbetrieb from the other two.
        /// </summary>
        public enum Parallelbetrieb
        {
            KeinParallelbetrieb = 0,
            Parallelbetrieb = 1,
            KeinParallelbetriebUndAlleMpp = 2,
        }
    }

    /// <summary>
    /// Parameter der MPP
    /// </summary>
    public class MppWrapper
    {
        /// <summary>
        /// The numeric fields start at zero so that fillMpPs can add tracker currents and powers to
        /// them.
        /// </summary>
        private Guid mppID;
        private double maxCurrent = 0;
        private double maxPower = 0;
        private double umppMax = 0;
        private double umppMin = 0;

        public MppWrapper()
        {
            MaxCurrent = 0;
            MaxPower = 0;
        }

        public Guid Id
        {
            get { return this.mppID; }
            set { this.mppID = value; }
        }

        public double MaxCurrent
        {
            get { return this.maxCurrent; }
            set { this.maxCurrent = value; }
        }

        public double MaxPower
        {
            get { return this.maxPower; }
            set { this.maxPower = value; }
        }

        public double UmppMax
        {
            get { return this.umppMax; }
            set { this.umppMax = value; }
        }

        public double UmppMin
        {
            get { return this.umppMin; }
            set { this.umppMin = value; }
        }
       
        /// <summary>
        /// Exact comparison of the four values, ignoring Id. A null argument throws.
        /// </summary>
        public bool ValueEqual(MppWrapper anObjToCompare)
        {
            return (this.MaxCurrent == anObjToCompare.MaxCurrent &&
                    this.UmppMin == anObjToCompare.UmppMin &&
                    this.UmppMax == anObjToCompare.UmppMax &&
                    this.MaxPower == anObjToCompare.MaxPower);
        }
    }
}
