/*
 * Models a heat pump unit with nullable technical data, a set of Pruefpunkt measurements and a set
 * of Einsatzgrenze entries, each holding a back-reference to the unit. The sets are hidden from
 * XML and travel as arrays, whose setters restore the back-references. CopyWithName builds a copy
 * that owns fresh copies of all children, and ResetVersion clears versions down the tree. The
 * rated values are read from the point flagged as Nennleistungspunkt. Equality and hashing cover
 * the scalar fields and the two references but not the child sets.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Helper;
using Iesi.Collections.Generic;

namespace QuareTix.Database.Model.Heatpump
{
    [Serializable, ComVisible(true)]
    public class Waermepumpe : Common.Product, IEquatable<Waermepumpe>
    {
        #region Initializer
        /// <summary>
        /// Both sets start empty, so the collection properties and the rated-value getters work on
        /// a new unit without further setup.
        /// </summary>
        public Waermepumpe()
        {
            _pruefpunkte = new HashedSet<Pruefpunkt>();
            _einsatzgrenzen = new HashedSet<Einsatzgrenze>();
        }
        #endregion

        #region Properties
        public virtual bool? Template { get; set; }
        public virtual Pruefnorm Pruefnorm { get; set; }
        public virtual Waermequelle Waermequelle { get; set; }

        /// <summary>
        /// Gets or sets Testbericht vorhanden
        /// </summary>
        public virtual bool? TestReport { get; set; }

        /// <summary>
        /// Gets or sets EHPA Quality Label
        /// </summary>
        public virtual bool? EHPAQualityLabel { get; set; }

        /// <summary>
        /// Gets or sets EHPA Quality Label erteilt am
        /// </summary>
        public virtual DateTime? EHPAQualityLabelErteiltAm { get; set; }

        /// <summary>
        /// Gets or sets Aus BAFA Liste
        /// </summary>
        public virtual bool? AusBAFAListe { get; set; }

        /// <summary>
        /// Gets or sets BAFA Liste erstellt am
        /// </summary>
        public virtual DateTime? BAFAListeErstelltAm { get; set; }

        public virtual double? VolumenstromNennQuelle { get; set; }
        public virtual double? VolumenstromMaxQuelle { get; set; }
        public virtual double? VolumenstromMinQuelle { get; set; }

        public virtual bool? HeizkreisPumpeIntern { get; set; }
        public virtual bool? HeizkreisPumpeTauschbar { get; set; }
        public virtual double? HeizkreisPumpeElLeistung { get; set; }

        public virtual double? VolumenstromNennSenke { get; set; }
        public virtual double? VolumenstromMaxSenke { get; set; }
        public virtual double? VolumenstromMinSenke { get; set; }

        public virtual double? SpeicherIntegriertVol { get; set; }
        public virtual double? ElZusatzHeizer { get; set; }

        public virtual string Kaeltemittel { get; set; }
        public virtual double? Kaeltemittelmenge { get; set; }

        public virtual double? Breite { get; set; }
        public virtual double? Laenge { get; set; }
        public virtual double? Hoehe { get; set; }
        public virtual double? Gewicht { get; set; }

        /// <summary>
        /// Read-only and computed, so it is kept out of XML; subclasses such as
        /// LuftWasserWaermepumpe override it to name their kind.
        /// </summary>
        [XmlIgnore]
        public virtual WaermepumpenTyp WaermepumpenTyp
        {
            get { return WaermepumpenTyp.NotDefinied; }
        }
        
        /// <summary>
        /// Not virtual, and the same fixed value for every instance and subclass.
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID { get { return "TWP"; } }
        #endregion

        #region Collections
        private ISet<Pruefpunkt> _pruefpunkte;
        private ISet<Einsatzgrenze> _einsatzgrenzen;

        /// <summary>
        /// Kept out of XML because the set is written through PruefpunkteSerialized instead.
        /// Assigning a new set here does not set the back-references of its points.
        /// </summary>
        [XmlIgnore]
        public virtual ISet<Pruefpunkt> Pruefpunkte
        {
            get { return _pruefpunkte; }
            set { _pruefpunkte = value; }
        }

        [XmlIgnore]
        public virtual ISet<Einsatzgrenze> Einsatzgrenzen
        {
            get { return _einsatzgrenzen; }
            set { _einsatzgrenzen = value; }
        }

        /// <summary>
        /// XML form of the point set, written under the element name Pruefpunkte.
        /// </summary>
        [XmlArray("Pruefpunkte")]
        [XmlArrayItem(typeof(Pruefpunkt))]
        public virtual Pruefpunkt[] PruefpunkteSerialized
        {
            // Returns a snapshot array, so changing the array does not change the set; a null set
            // gives null.
            get { return _pruefpunkte == null ? null : _pruefpunkte.ToArray(); }

            set
            {
                if (value == null)
                {
                    // A null array clears the set to null, not to an empty set.
                    _pruefpunkte = null;
                }
                else
                {
                    // Back-references are set before the points go into the new set. Pruefpunkt
                    // hashing includes whether an owner is set, so each point is filed under the
                    // hash it keeps afterwards.
                    foreach(var pruefpunkt in value)
                        SetCircularReference(pruefpunkt);
                    _pruefpunkte = new HashedSet<Pruefpunkt>(value);
                }
            }
        }

        [XmlArrayItem(typeof(Einsatzgrenze))]
        [XmlArray("Einsatzgrenzen")]
        public virtual Einsatzgrenze[] EinsatzgrenzenSerialized
        {
            get { return _einsatzgrenzen == null ? null : _einsatzgrenzen.ToArray(); }

            set
            {
                if (value == null)
                {
                    _einsatzgrenzen = null;
                }
                else
                {
                    // Same pattern as PruefpunkteSerialized: each entry gets this unit as owner
                    // before the set is built from the array.
                    foreach(var einsatzgrenze in value)
                        SetCircularReference(einsatzgrenze);
                    _einsatzgrenzen = new HashedSet<Einsatzgrenze>(value);
                }
            }
        }
        #endregion

        #region Functions

        public override Common.Product CopyWithName(string nameOfCopy, bool userdefined)
        {
            // The cast throws InvalidCastException if the base copy is not a Waermepumpe.
            var copy = (Waermepumpe)base.CopyWithName(nameOfCopy, userdefined);
            
            // New sets are assigned before filling, so the copy never shares a set with this unit.
            // Each child copy points back to the copy, not to this unit.
            copy.Pruefpunkte = new HashedSet<Pruefpunkt>();
            foreach (var pruefpunkt in Pruefpunkte)
                copy.Pruefpunkte.Add(pruefpunkt.CopyWithWaermepumpe(copy, userdefined));
            copy.Einsatzgrenzen = new HashedSet<Einsatzgrenze>();
            foreach (var einsatzgrenze in Einsatzgrenzen)
                copy.Einsatzgrenzen.Add(einsatzgrenze.CopyWithWaermepumpe(copy, userdefined));

            // Clears the version of the copy and, through the override below, of every child just
            // added.
            return copy.ResetVersion();
        }

        public override Common.Product ResetVersion()
        {
            // Resets the base fields first, then each Pruefpunkt and Einsatzgrenze, and returns
            // this for chaining.
            base.ResetVersion();

            foreach (var pruefpunkt in Pruefpunkte)
                pruefpunkt.ResetVersion();

            foreach (var einsatzgrenze in Einsatzgrenzen)
                einsatzgrenze.ResetVersion();

            return this;
        }

        /// <summary>
        /// Called by the serialized-array setters to link a child read from XML to this unit.
        /// </summary>
        private void SetCircularReference(Pruefpunkt pruefpunkt)
        {
            pruefpunkt.Waermepumpe = this;
        }
        private void SetCircularReference(Einsatzgrenze einsatzgrenze)
        {
            einsatzgrenze.Waermepumpe = this;
        }

        /// <summary>
        /// Scans the points in set order and returns the Heizleistung of the first point with
        /// Nennleistungspunkt true; null or false flags are skipped. With no such point the result
        /// is null. If several points are flagged, the set's enumeration order decides which one
        /// wins.
        /// </summary>
        public virtual double? Nennleistung
        {
            get
            {
                foreach (var punkt in _pruefpunkte)
                    if (punkt.Nennleistungspunkt.GetValueOrDefault(false))
                        return punkt.Heizleistung;
                return null;
            }
        }

        /// <summary>
        /// Same scan as Nennleistung, but returns Heizleistung divided by ElLeistung: 8 and 2 give
        /// 4. An ElLeistung of 0 yields infinity or NaN from double division rather than an
        /// exception.
        /// </summary>
        public virtual double? JAZ
        {
            get
            {
                foreach (var punkt in _pruefpunkte)
                    if (punkt.Nennleistungspunkt.GetValueOrDefault(false))
                        return punkt.Heizleistung / punkt.ElLeistung;
                return null;
            }
        }

        /// <summary>
        /// Same scan as Nennleistung, but returns the point's ElLeistung.
        /// </summary>
        public virtual double? NennleistungElektrisch
        {
            get {
                foreach (var punkt in _pruefpunkte)
                    if (punkt.Nennleistungspunkt.GetValueOrDefault(false))
                        return punkt.ElLeistung;
                return null;
            }
        }
    
        public virtual bool Equals(Waermepumpe other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Compares the base product fields, every nullable scalar and Kaeltemittel, and
            // compares Pruefnorm and Waermequelle by their own equality. The child sets and
            // WaermepumpenTyp are left out, which also keeps Pruefpunkt equality, which calls
            // this, from recursing.
            return base.Equals(other) && other.AusBAFAListe.Equals(AusBAFAListe) && other.BAFAListeErstelltAm.Equals(BAFAListeErstelltAm) && other.Breite.Equals(Breite) && other.EHPAQualityLabel.Equals(EHPAQualityLabel) && other.EHPAQualityLabelErteiltAm.Equals(EHPAQualityLabelErteiltAm) && other.ElZusatzHeizer.Equals(ElZusatzHeizer) && other.Gewicht.Equals(Gewicht) && other.HeizkreisPumpeElLeistung.Equals(HeizkreisPumpeElLeistung) && other.HeizkreisPumpeIntern.Equals(HeizkreisPumpeIntern) && other.HeizkreisPumpeTauschbar.Equals(HeizkreisPumpeTauschbar) && other.Hoehe.Equals(Hoehe) && Equals(other.Kaeltemittel, Kaeltemittel) && other.Kaeltemittelmenge.Equals(Kaeltemittelmenge) && other.Laenge.Equals(Laenge) && Equals(other.Pruefnorm, Pruefnorm) && other.SpeicherIntegriertVol.Equals(SpeicherIntegriertVol) && other.Template.Equals(Template) && other.TestReport.Equals(TestReport) && other.VolumenstromMaxQuelle.Equals(VolumenstromMaxQuelle) && other.VolumenstromMaxSenke.Equals(VolumenstromMaxSenke) && other.VolumenstromMinQuelle.Equals(VolumenstromMinQuelle) && other.VolumenstromMinSenke.Equals(VolumenstromMinSenke) && other.VolumenstromNennQuelle.Equals(VolumenstromNennQuelle) && other.VolumenstromNennSenke.Equals(VolumenstromNennSenke) && Equals(other.Waermequelle, Waermequelle);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // Any Waermepumpe, including a subclass, passes the as cast, so a call on a base
            // instance compares only the fields above.
            return Equals(obj as Waermepumpe);
        }

        /// <summary>
        /// Uses the same fields as Equals, so equal units hash alike. Child sets are left out,
        /// as in Equals.
        /// </summary>
        public override int GetHashCode()
        {
            unchecked
            {
                // Starts from the base hash and folds in each field by multiplying by 397 and
                // XORing. Null references add 0, and an empty nullable value also hashes to 0.
                int result = base.GetHashCode();
                result = (result * 397) ^ AusBAFAListe.GetHashCode();
                result = (result * 397) ^ BAFAListeErstelltAm.GetHashCode();
                result = (result * 397) ^ Breite.GetHashCode();
                result = (result * 397) ^ EHPAQualityLabel.GetHashCode();
                result = (result * 397) ^ EHPAQualityLabelErteiltAm.GetHashCode();
                result = (result * 397) ^ ElZusatzHeizer.GetHashCode();
                result = (result * 397) ^ Gewicht.GetHashCode();
                result = (result * 397) ^ HeizkreisPumpeElLeistung.GetHashCode();
                result = (result * 397) ^ HeizkreisPumpeIntern.GetHashCode();
                result = (result * 397) ^ HeizkreisPumpeTauschbar.GetHashCode();
                result = (result * 397) ^ Hoehe.GetHashCode();
                result = (result * 397) ^ (Kaeltemittel != null ? Kaeltemittel.GetHashCode() : 0);
                result = (result * 397) ^ Kaeltemittelmenge.GetHashCode();
                result = (result * 397) ^ Laenge.GetHashCode();
                result = (result * 397) ^ (Pruefnorm != null ? Pruefnorm.GetHashCode() : 0);
                result = (result * 397) ^ SpeicherIntegriertVol.GetHashCode();
                result = (result * 397) ^ Template.GetHashCode();
                result = (result * 397) ^ TestReport.GetHashCode();
                result = (result * 397) ^ VolumenstromMaxQuelle.GetHashCode();
                result = (result * 397) ^ VolumenstromMaxSenke.GetHashCode();
                result = (result * 397) ^ VolumenstromMinQuelle.GetHashCode();
                result = (result * 397) ^ VolumenstromMinSenke.GetHashCode();
                result = (result * 397) ^ VolumenstromNennQuelle.GetHashCode();
                result = (result * 397) ^ VolumenstromNennSenke.GetHashCode();
                result = (result * 397) ^ (Waermequelle != null ? Waermequelle.GetHashCode() : 0);
                return result;
            }
        }
        #endregion
    }
}
