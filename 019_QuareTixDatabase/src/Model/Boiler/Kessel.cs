using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Model.Common;

namespace QuareTix.Database.Model.Boiler
{
    /// <summary>
    /// Kessel.
    /// </summary>
    [Serializable, ComVisible(true)]
    public class Kessel : Product, IEquatable<Kessel>
    {
        private Nachheizungstyp nachheizungstyp;
        private double? nennleistung;
        private Modulierungsart modulierungsart;
        private int? brennstoffNr;
        private double? nennSpreizung;
        private double? maxSpreizung;
        private double? minSpreizung;
        /// <summary>
        /// Used together with SpreizungErsteStufe as the first-stage operating point of a
        /// multi-stage or modulating boiler.
        /// </summary>
        private double? leistungErsteStufe;
        private double? spreizungErsteStufe;
        private bool? ruecklaufbeimischung;
        private double? tMinRuecklauf;
        private double? tLowRuecklauf;
        private double? etaRuecklaufTLow;
        /// <summary>
        /// The _HO members keep a second set of efficiencies for heating-oil boilers next to the
        /// main set.
        /// </summary>
        private double? etaRuecklaufTLow_HO;
        private double? tHighRuecklauf;
        private double? etaRuecklaufTHigh;
        private double? etaRuecklaufTHigh_HO;
        private double? nutzungsgradSommer;
        private double? nutzungsgradSommer_HO;

        #region Slow Properties

        /// <summary>
        /// Heizungstyp.
        /// </summary>
        public virtual Nachheizungstyp Nachheizungstyp
        {
            get { return nachheizungstyp; }
            set { nachheizungstyp = value; }
        }

        /// <summary>
        /// Feuerungswärmeleistung [kW].
        /// </summary>
        public virtual double? Nennleistung
        {
            get { return nennleistung; }
            set { nennleistung = value; }
        }

        /// <summary>
        /// Modulierungsart: constant, twostage, modulating.
        /// </summary>
        public virtual Modulierungsart Modulierungsart
        {
            get { return modulierungsart; }
            set { modulierungsart = value; }
        }

        /// <summary>
        /// Nr. Brennstoff.
        /// </summary>
        public virtual int? BrennstoffNr
        {
            get { return brennstoffNr; }
            set { brennstoffNr = value; }
        }

        /// <summary>
        /// Nennspreizung [K].
        /// </summary>
        public virtual double? NennSpreizung
        {
            get { return nennSpreizung; }
            set { nennSpreizung = value; }
        }

        /// <summary>
        /// Maximale Spreizung [K].
        /// </summary>
        public virtual double? MaxSpreizung
        {
            get { return maxSpreizung; }
            set { maxSpreizung = value; }
        }

        /// <summary>
        /// Minimale Spreizung [K].
        /// </summary>
        public virtual double? MinSpreizung
        {
            get { return minSpreizung; }
            set { minSpreizung = value; }
        }

        /// <summary>
        /// Bei modulierendem Kesseln die Leistung für die erste Stufe [kW].
        /// </summary>
        public virtual double? LeistungErsteStufe
        {
            get { return leistungErsteStufe; }
            set { leistungErsteStufe = value; }
        }

        /// <summary>
        /// Bei modulierendem Kesseln die Spreizung für die erste Stufe [K].
        /// </summary>
        public virtual double? SpreizungErsteStufe
        {
            get { return spreizungErsteStufe; }
            set { spreizungErsteStufe = value; }
        }

        /// <summary>
        /// Ruecklaufbeimischung.
        /// </summary>
        public virtual bool? Ruecklaufbeimischung
        {
            get { return ruecklaufbeimischung; }
            set { ruecklaufbeimischung = value; }
        }

        /// <summary>
        /// Mindest-Ruecklauftemperatur [°C].
        /// </summary>
        public virtual double? TMinRuecklauf
        {
            get { return tMinRuecklauf; }
            set { tMinRuecklauf = value; }
        }

        /// <summary>
        /// niedrige Rücklauftemperatur, im NT [°C].
        /// </summary>
        public virtual double? TLowRuecklauf
        {
            get { return tLowRuecklauf; }
            set { tLowRuecklauf = value; }
        }

        /// <summary>
        /// Wirkungsgrad bei niedriger Rücklauftemperatur.
        /// </summary>
        public virtual double? EtaRuecklaufTLow
        {
            get { return etaRuecklaufTLow; }
            set { etaRuecklaufTLow = value; }
        }

        /// <summary>
        /// Wirkungsgrad bei niedriger Rücklauftemperatur für Heizölkessel.
        /// </summary>
        public virtual double? EtaRuecklaufTLow_HO
        {
            get { return etaRuecklaufTLow_HO; }
            set { etaRuecklaufTLow_HO = value; }
        }

        /// <summary>
        /// hohe Rücklauftemperatur, im HT.
        /// </summary>
        public virtual double? THighRuecklauf
        {
            get { return tHighRuecklauf; }
            set { tHighRuecklauf = value; }
        }

        /// <summary>
        /// Wirkungsgrad bei hoher Rücklauftemperatur.
        /// </summary>
        public virtual double? EtaRuecklaufTHigh
        {
            get { return etaRuecklaufTHigh; }
            set { etaRuecklaufTHigh = value; }
        }

        /// <summary>
        /// Wirkungsgrad bei hoher Rücklauftemperatur für Heizölkessel.
        /// </summary>
        public virtual double? EtaRuecklaufTHigh_HO
        {
            get { return etaRuecklaufTHigh_HO; }
            set { etaRuecklaufTHigh_HO = value; }
        }

        /// <summary>
        /// Wirkungsgrad im Sommer bei hoher Rücklauftemperatur (nur Gas...).
        /// </summary>
        public virtual double? NutzungsgradSommer
        {
            get { return nutzungsgradSommer; }
            set { nutzungsgradSommer = value; }
        }

        /// <summary>
        /// Wirkungsgrad im Sommer bei hoher Rücklauftemperatur für Heizölkessel (nur Gas...).
        /// </summary>
        public virtual double? NutzungsgradSommer_HO
        {
            get { return nutzungsgradSommer_HO; }
            set { nutzungsgradSommer_HO = value; }
        }
        #endregion

        #region override Product

        /// <summary>
        /// TRNSYS TSolCreatorClassID.
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID
        {
            // The class ID is fixed for every instance and ignored by XML serialization, so it is
            // never written to or read from stored XML.
            get { return "Tbrenner_mod"; }
        }

        /// <summary>
        /// Product type.
        /// </summary>
        public override string ProductType
        {
            get
            {
                // Throws NullReferenceException when Nachheizungstyp has not been set.
                return Nachheizungstyp.Name;
            }
        }

        #endregion

        #region Helper Properties

        /// <summary>
        /// Modulierungsart: constant, twostage, modulating.
        /// </summary>
        public virtual string ModulierungsartName
        {
            // Throws NullReferenceException when Modulierungsart has not been set; the hash and
            // equality code tolerate a null value here, but this property does not.
            get { return Modulierungsart.Name; }
        }

        #endregion

        #region IEquatable

        /// <summary>
        /// Determines whether the specified object is equal to the current object.
        /// </summary>
        /// <returns>
        /// true if the specified object  is equal to the current object; otherwise, false.
        /// </returns>
        /// <param name="other">
        /// The object to compare with the current object. 
        /// </param>
        public bool Equals(Kessel other)
        {
            // A null argument is never equal, and the same instance is always equal without
            // walking all members.
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Nullable members compare by value: two nulls are equal, and a null never equals a
            // set value. Double members use exact equality, so efficiencies computed along
            // different paths may differ in the last bit and make otherwise identical boilers
            // unequal. The member list here must match the one in GetHashCode.
            return base.Equals(other) && other.BrennstoffNr.Equals(BrennstoffNr) && other.EtaRuecklaufTHigh.Equals(EtaRuecklaufTHigh) && other.EtaRuecklaufTHigh_HO.Equals(EtaRuecklaufTHigh_HO) && other.EtaRuecklaufTLow.Equals(EtaRuecklaufTLow) && other.EtaRuecklaufTLow_HO.Equals(EtaRuecklaufTLow_HO) && other.LeistungErsteStufe.Equals(LeistungErsteStufe) && other.MaxSpreizung.Equals(MaxSpreizung) && other.MinSpreizung.Equals(MinSpreizung) && Equals(other.Modulierungsart, Modulierungsart) && Equals(other.Nachheizungstyp, Nachheizungstyp) && other.Nennleistung.Equals(Nennleistung) && other.NennSpreizung.Equals(NennSpreizung) && other.NutzungsgradSommer.Equals(NutzungsgradSommer) && other.NutzungsgradSommer_HO.Equals(NutzungsgradSommer_HO) && other.Ruecklaufbeimischung.Equals(Ruecklaufbeimischung) && other.SpreizungErsteStufe.Equals(SpreizungErsteStufe) && other.THighRuecklauf.Equals(THighRuecklauf) && other.TLowRuecklauf.Equals(TLowRuecklauf) && other.TMinRuecklauf.Equals(TMinRuecklauf);
        }

        /// <summary>
        /// Determines whether the specified object is equal to the current object. Checks the equality of this class.
        /// </summary>
        /// <returns>
        /// true if the specified object is an instance of this class, is not null and is equal to the current object; otherwise, false.
        /// </returns>
        /// <param name="obj">
        /// The object to compare with the current object. 
        /// </param><filterpriority>2</filterpriority>
        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // The as cast yields null for any object that is not a Kessel, and the typed Equals
            // then returns false. A subclass instance still passes this cast, so it is compared on
            // the Kessel members only.
            return Equals(obj as Kessel);
        }

        /// <summary>
        /// Serves as a hash function for a particular type. Calculates the hash code of this class.
        /// </summary>
        /// <returns>
        /// A hash code for the current object.
        /// </returns>
        public override int GetHashCode()
        {
            // Overflow from repeated multiplication by 397 is intended and must wrap; in a checked
            // build context, removing unchecked would throw OverflowException. Each step
            // multiplies the running value by the odd prime and XORs in the next member, so the
            // result depends on member order: mixing in fuel 3 after a base hash of 1 gives (1 *
            // 397) ^ 3 = 398.
            unchecked
            {
                // Starting from the base hash keeps GetHashCode consistent with Equals, which also
                // requires base.Equals; any member added to Equals must also be folded in here or
                // equal objects stay equal but lose hash spread.
                int result = base.GetHashCode();
                // Unlike the other members, the fuel number is mixed in as its raw int value
                // instead of its hash code; null and zero both contribute 0, so two boilers
                // differing only in null versus fuel 0 hash alike but compare unequal, which is
                // allowed.
                result = (result * 397) ^ (BrennstoffNr.HasValue ? BrennstoffNr.Value : 0);
                result = (result * 397) ^ (EtaRuecklaufTHigh.HasValue ? EtaRuecklaufTHigh.Value.GetHashCode() : 0);
                result = (result * 397) ^ (EtaRuecklaufTHigh_HO.HasValue ? EtaRuecklaufTHigh_HO.Value.GetHashCode() : 0);
                result = (result * 397) ^ (EtaRuecklaufTLow.HasValue ? EtaRuecklaufTLow.Value.GetHashCode() : 0);
                result = (result * 397) ^ (EtaRuecklaufTLow_HO.HasValue ? EtaRuecklaufTLow_HO.Value.GetHashCode() : 0);
                result = (result * 397) ^ (LeistungErsteStufe.HasValue ? LeistungErsteStufe.Value.GetHashCode() : 0);
                result = (result * 397) ^ (MaxSpreizung.HasValue ? MaxSpreizung.Value.GetHashCode() : 0);
                result = (result * 397) ^ (MinSpreizung.HasValue ? MinSpreizung.Value.GetHashCode() : 0);
                // Modulierungsart and Nachheizungstyp are reference types, so they are
                // null-checked here and compared with the static object.Equals in Equals, which
                // treats two nulls as equal.
                result = (result * 397) ^ (Modulierungsart != null ? Modulierungsart.GetHashCode() : 0);
                result = (result * 397) ^ (Nachheizungstyp != null ? Nachheizungstyp.GetHashCode() : 0);
                result = (result * 397) ^ (Nennleistung.HasValue ? Nennleistung.Value.GetHashCode() : 0);
                result = (result * 397) ^ (NennSpreizung.HasValue ? NennSpreizung.Value.GetHashCode() : 0);
                result = (result * 397) ^ (NutzungsgradSommer.HasValue ? NutzungsgradSommer.Value.GetHashCode() : 0);
                result = (result * 397) ^ (NutzungsgradSommer_HO.HasValue ? NutzungsgradSommer_HO.Value.GetHashCode() : 0);
                result = (result * 397) ^ (Ruecklaufbeimischung.HasValue ? Ruecklaufbeimischung.Value.GetHashCode() : 0);
                result = (result * 397) ^ (SpreizungErsteStufe.HasValue ? SpreizungErsteStufe.Value.GetHashCode() : 0);
                result = (result * 397) ^ (THighRuecklauf.HasValue ? THighRuecklauf.Value.GetHashCode() : 0);
                result = (result * 397) ^ (TLowRuecklauf.HasValue ? TLowRuecklauf.Value.GetHashCode() : 0);
                result = (result * 397) ^ (TMinRuecklauf.HasValue ? TMinRuecklauf.Value.GetHashCode() : 0);
                return result;
            }
        }

        #endregion
    }
}
