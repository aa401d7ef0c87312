/*
 * Holds the data of one Parabolrinnenkollektor as a serializable model that extends Kollektor: a
 * tube count, an insulation thickness, a glass type, a standstill temperature, a diffuse IAM value
 * and two series of IAM values, l and q, each indexed 0 to 18. Each value sits in a private field
 * behind a virtual property with a plain getter and setter, and nothing is checked or derived when
 * a value is set. Two read-only properties are excluded from XML serialization and return fixed
 * values that identify the collector kind. Value equality and the hash code both build on the base
 * class result, the inherited Gewicht and every field declared here, so the two methods must be
 * changed together.
 */
namespace QuareTix.Database.Model.Collector
{
    using System;
    using System.Runtime.InteropServices;
    using System.Xml.Serialization;
    /// <summary>
    /// Parabolrinnenkollektor, Daten der Kollektoren können auch im TSol gefunden werden.
    /// </summary>
    [Serializable()]
    [global::System.Runtime.InteropServices.ComVisible(true)]
    public class Parabolrinnenkollektor : Kollektor, IEquatable<Parabolrinnenkollektor>
    {
        /// <summary>
        /// Null in any of these nullable fields means the value is not set. The setters store null
        /// as given, Equals treats two nulls as equal, and GetHashCode lets a null add 0 to the
        /// hash.
        /// </summary>
        private int? _anzahlRoehren;
        private double? _dickeDaemmung;
        /// <summary>
        /// This field is not a Nullable&lt;T&gt;. Equals compares it through the static
        /// object.Equals, and GetHashCode tests it against null and mixes in 0 in that case, so a
        /// null glass type never throws in either method.
        /// </summary>
        private AbdeckungGlasart _abdeckungGlasart;
        private double? _stillstandstemperatur;
        private double? _iamDiffus;
        /// <summary>
        /// First field of the l series, _iaml0 to _iaml18. Each index has its own field and
        /// property rather than an array element, so adding an index means adding a field, a
        /// property, an Equals term and a GetHashCode line.
        /// </summary>
        private double? _iaml0;
        private double? _iaml1;
        private double? _iaml2;
        private double? _iaml3;
        private double? _iaml4;
        private double? _iaml5;
        private double? _iaml6;
        private double? _iaml7;
        private double? _iaml8;
        private double? _iaml9;
        private double? _iaml10;
        private double? _iaml11;
        private double? _iaml12;
        private double? _iaml13;
        private double? _iaml14;
        private double? _iaml15;
        private double? _iaml16;
        private double? _iaml17;
        private double? _iaml18;
        /// <summary>
        /// The q series, _iamq0 to _iamq18, is built the same way as the l series. Its properties
        /// carry the same summaries as the l ones, so the l or q in the name is the only thing that
        /// tells the two series apart.
        /// </summary>
        private double? _iamq0;
        private double? _iamq1;
        private double? _iamq2;
        private double? _iamq3;
        private double? _iamq4;
        private double? _iamq5;
        private double? _iamq6;
        private double? _iamq7;
        private double? _iamq8;
        private double? _iamq9;
        private double? _iamq10;
        private double? _iamq11;
        private double? _iamq12;
        private double? _iamq13;
        private double? _iamq14;
        private double? _iamq15;
        private double? _iamq16;
        private double? _iamq17;
        private double? _iamq18;

        /// <summary>
        /// Anzahl der Rohre ...
        /// </summary>
        public virtual int? AnzahlRoehren
        {
            // The value is returned and stored unchanged, with no range check.
            get { return this._anzahlRoehren; }
            // Any int or null is accepted here, including zero or a negative count.
            set { this._anzahlRoehren = value; }
        }

        /// <summary>
        /// Dicke der Daemmung des Kollektors.
        /// </summary>
        public virtual double? DickeDaemmung
        {
            // Stored as given; no unit or range is enforced here.
            get { return this._dickeDaemmung; }
            set { this._dickeDaemmung = value; }
        }

        /// <summary>
        /// Glasart des Kollektors.
        /// </summary>
        public virtual AbdeckungGlasart AbdeckungGlasart
        {
            get { return _abdeckungGlasart; }
            // Setting null is allowed; Equals then matches only another instance whose glass type
            // is also null.
            set { this._abdeckungGlasart = value; }
        }

        /// <summary>
        /// Die Stillstandstemperatur des Kollektors.
        /// </summary>
        public virtual double? Stillstandstemperatur
        {
            // Stored unchanged; null counts as its own state in Equals, distinct from every
            // number.
            get { return this._stillstandstemperatur; }
            set { this._stillstandstemperatur = value; }
        }

        /// <summary>
        /// IAM Diffus Wert.
        /// </summary>
        public virtual double? IamDiffus
        {
            // Kept apart from both numbered series; Equals and GetHashCode take it just after the
            // inherited Gewicht.
            get { return this._iamDiffus; }
            set { this._iamDiffus = value; }
        }

        /// <summary>
        /// IAM 0 Wert.
        /// </summary>
        public virtual double? Iaml0
        {
            // Like its neighbours this is a plain pass-through with no link between indices, so
            // nothing checks that the values of a series are all set or ordered.
            get { return this._iaml0; }
            set { this._iaml0 = value; }
        }

        /// <summary>
        /// IAM 1 Wert.
        /// </summary>
        public virtual double? Iaml1
        {
            get { return this._iaml1; }
            set { this._iaml1 = value; }
        }

        /// <summary>
        /// IAM 2 Wert.
        /// </summary>
        public virtual double? Iaml2
        {
            get { return this._iaml2; }
            set { this._iaml2 = value; }
        }

        /// <summary>
        /// IAM 3 Wert.
        /// </summary>
        public virtual double? Iaml3
        {
            get { return this._iaml3; }
            set { this._iaml3 = value; }
        }

        /// <summary>
        /// IAM 4 Wert.
        /// </summary>
        public virtual double? Iaml4
        {
            get { return this._iaml4; }
            set { this._iaml4 = value; }
        }

        /// <summary>
        /// IAM 5 Wert.
        /// </summary>
        public virtual double? Iaml5
        {
            get { return this._iaml5; }
            set { this._iaml5 = value; }
        }

        /// <summary>
        /// IAM 6 Wert.
        /// </summary>
        public virtual double? Iaml6
        {
            get { return this._iaml6; }
            set { this._iaml6 = value; }
        }

        /// <summary>
        /// IAM 7 Wert.
        /// </summary>
        public virtual double? Iaml7
        {
            get { return this._iaml7; }
            set { this._iaml7 = value; }
        }

        /// <summary>
        /// IAM 8 Wert.
        /// </summary>
        public virtual double? Iaml8
        {
            get { return this._iaml8; }
            set { this._iaml8 = value; }
        }

        /// <summary>
        /// IAM 9 Wert.
        /// </summary>
        public virtual double? Iaml9
        {
            get { return this._iaml9; }
            set { this._iaml9 = value; }
        }

        /// <summary>
        /// IAM 10 Wert.
        /// </summary>
        public virtual double? Iaml10
        {
            // Equals and GetHashCode visit the l series in the order 0, 1, 10 to 18, then 2 to 9.
            // The order changes the hash value but not which instances compare equal.
            get { return this._iaml10; }
            set { this._iaml10 = value; }
        }

        /// <summary>
        /// IAM 11 Wert.
        /// </summary>
        public virtual double? Iaml11
        {
            get { return this._iaml11; }
            set { this._iaml11 = value; }
        }

        /// <summary>
        /// IAM 12 Wert.
        /// </summary>
        public virtual double? Iaml12
        {
            get { return this._iaml12; }
            set { this._iaml12 = value; }
        }

        /// <summary>
        /// IAM 13 Wert.
        /// </summary>
        public virtual double? Iaml13
        {
            get { return this._iaml13; }
            set { this._iaml13 = value; }
        }

        /// <summary>
        /// IAM 14 Wert.
        /// </summary>
        public virtual double? Iaml14
        {
            get { return this._iaml14; }
            set { this._iaml14 = value; }
        }

        /// <summary>
        /// IAM 15 Wert.
        /// </summary>
        public virtual double? Iaml15
        {
            get { return this._iaml15; }
            set { this._iaml15 = value; }
        }

        /// <summary>
        /// IAM 16 Wert.
        /// </summary>
        public virtual double? Iaml16
        {
            get { return this._iaml16; }
            set { this._iaml16 = value; }
        }

        /// <summary>
        /// IAM 17 Wert.
        /// </summary>
        public virtual double? Iaml17
        {
            get { return this._iaml17; }
            set { this._iaml17 = value; }
        }

        /// <summary>
        /// IAM 18 Wert.
        /// </summary>
        public virtual double? Iaml18
        {
            get { return this._iaml18; }
            set { this._iaml18 = value; }
        }

        /// <summary>
        /// IAM 0 Wert.
        /// </summary>
        public virtual double? Iamq0
        {
            // Shares its summary with Iaml0, so callers must rely on the q in the name to pick the
            // right series.
            get { return this._iamq0; }
            set { this._iamq0 = value; }
        }

        /// <summary>
        /// IAM 1 Wert.
        /// </summary>
        public virtual double? Iamq1
        {
            get { return this._iamq1; }
            set { this._iamq1 = value; }
        }

        /// <summary>
        /// IAM 2 Wert.
        /// </summary>
        public virtual double? Iamq2
        {
            get { return this._iamq2; }
            set { this._iamq2 = value; }
        }

        /// <summary>
        /// IAM 3 Wert.
        /// </summary>
        public virtual double? Iamq3
        {
            get { return this._iamq3; }
            set { this._iamq3 = value; }
        }

        /// <summary>
        /// IAM 4 Wert.
        /// </summary>
        public virtual double? Iamq4
        {
            get { return this._iamq4; }
            set { this._iamq4 = value; }
        }

        /// <summary>
        /// IAM 5 Wert.
        /// </summary>
        public virtual double? Iamq5
        {
            get { return this._iamq5; }
            set { this._iamq5 = value; }
        }

        /// <summary>
        /// IAM 6 Wert.
        /// </summary>
        public virtual double? Iamq6
        {
            get { return this._iamq6; }
            set { this._iamq6 = value; }
        }

        /// <summary>
        /// IAM 7 Wert.
        /// </summary>
        public virtual double? Iamq7
        {
            get { return this._iamq7; }
            set { this._iamq7 = value; }
        }

        /// <summary>
        /// IAM 8 Wert.
        /// </summary>
        public virtual double? Iamq8
        {
            get { return this._iamq8; }
            set { this._iamq8 = value; }
        }

        /// <summary>
        /// IAM 9 Wert.
        /// </summary>
        public virtual double? Iamq9
        {
            get { return this._iamq9; }
            set { this._iamq9 = value; }
        }

        /// <summary>
        /// IAM 10 Wert.
        /// </summary>
        public virtual double? Iamq10
        {
            get { return this._iamq10; }
            set { this._iamq10 = value; }
        }

        /// <summary>
        /// IAM 11 Wert.
        /// </summary>
        public virtual double? Iamq11
        {
            get { return this._iamq11; }
            set { this._iamq11 = value; }
        }

        /// <summary>
        /// IAM 12 Wert.
        /// </summary>
        public virtual double? Iamq12
        {
            get { return this._iamq12; }
            set { this._iamq12 = value; }
        }

        /// <summary>
        /// IAM 13 Wert.
        /// </summary>
        public virtual double? Iamq13
        {
            get { return this._iamq13; }
            set { this._iamq13 = value; }
        }

        /// <summary>
        /// IAM 14 Wert.
        /// </summary>
        public virtual double? Iamq14
        {
            get { return this._iamq14; }
            set { this._iamq14 = value; }
        }

        /// <summary>
        /// IAM 15 Wert.
        /// </summary>
        public virtual double? Iamq15
        {
            get { return this._iamq15; }
            set { this._iamq15 = value; }
        }

        /// <summary>
        /// IAM 16 Wert.
        /// </summary>
        public virtual double? Iamq16
        {
            get { return this._iamq16; }
            set { this._iamq16 = value; }
        }

        /// <summary>
        /// IAM 17 Wert.
        /// </summary>
        public virtual double? Iamq17
        {
            get { return this._iamq17; }
            set { this._iamq17 = value; }
        }

        /// <summary>
        /// IAM 18 Wert.
        /// </summary>
        public virtual double? Iamq18
        {
            // Last value of the q series; in Equals and GetHashCode only the standstill
            // temperature follows it.
            get { return this._iamq18; }
            set { this._iamq18 = value; }
        }

        /// <summary>
        /// Diese ID wird von der TSol Oberfläche benötigt um den Kollektortyp als solchen zu finden.
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID
        {
            // Returns the same literal on every call. It is not stored on the instance, it is not
            // serialized, and it takes no part in Equals.
            get { return "TParabolrinnenKollektor"; }
        }
        
        /// <summary>
        /// Der Kollektortyp.
        /// </summary>       
        [XmlIgnore]
        public override KollektorTyp KollektorTyp
        {
            // Overrides the base KollektorTyp with a fixed value. Because of XmlIgnore it is never
            // written, so a deserialized object gets its kind from its class and not from the
            // data.
            get { return KollektorTyp.Parabolrinnenkollektor; }
        }

        /// <summary>
        /// Checks for null first, then reference identity, then base equality, the glass type and
        /// each nullable value; the &amp;&amp; chain stops at the first mismatch. Two Nullable
        /// values are equal when both are null or both hold equal values. For example, two
        /// instances that differ only in Iaml5 being null on one and 0.0 on the other return false,
        /// even though both add 0 to the hash.
        /// </summary>
        public virtual bool Equals(Parabolrinnenkollektor other)
        {
            // A null argument gives false rather than throwing.
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Gewicht is not declared in this class but is compared here as an inherited value. On
            // the other side, AnzahlRoehren is read through the virtual property and every other
            // value through its field.
            return base.Equals(other) && Equals(other.AbdeckungGlasart, this.AbdeckungGlasart) && other.AnzahlRoehren.Equals(this._anzahlRoehren) && other._dickeDaemmung.Equals(this._dickeDaemmung) && other.Gewicht.Equals(this.Gewicht) && other._iamDiffus.Equals(this._iamDiffus) && other._iaml0.Equals(this._iaml0) && other._iaml1.Equals(this._iaml1) && other._iaml10.Equals(this._iaml10) && other._iaml11.Equals(this._iaml11) && other._iaml12.Equals(this._iaml12) && other._iaml13.Equals(this._iaml13) && other._iaml14.Equals(this._iaml14) && other._iaml15.Equals(this._iaml15) && other._iaml16.Equals(this._iaml16) && other._iaml17.Equals(this._iaml17) && other._iaml18.Equals(this._iaml18) && other._iaml2.Equals(this._iaml2) && other._iaml3.Equals(this._iaml3) && other._iaml4.Equals(this._iaml4) && other._iaml5.Equals(this._iaml5) && other._iaml6.Equals(this._iaml6) && other._iaml7.Equals(this._iaml7) && other._iaml8.Equals(this._iaml8) && other._iaml9.Equals(this._iaml9) && other._iamq0.Equals(this._iamq0) && other._iamq1.Equals(this._iamq1) && other._iamq10.Equals(this._iamq10) && other._iamq11.Equals(this._iamq11) && other._iamq12.Equals(this._iamq12) && other._iamq13.Equals(this._iamq13) && other._iamq14.Equals(this._iamq14) && other._iamq15.Equals(this._iamq15) && other._iamq16.Equals(this._iamq16) && other._iamq17.Equals(this._iamq17) && other._iamq18.Equals(this._iamq18) && other._iamq2.Equals(this._iamq2) && other._iamq3.Equals(this._iamq3) && other._iamq4.Equals(this._iamq4) && other._iamq5.Equals(this._iamq5) && other._iamq6.Equals(this._iamq6) && other._iamq7.Equals(this._iamq7) && other._iamq8.Equals(this._iamq8) && other._iamq9.Equals(this._iamq9) && other._stillstandstemperatur.Equals(this._stillstandstemperatur);
        }

        /// <summary>
        /// Forwards to the typed overload. An argument of another type becomes null through the as
        /// cast and so returns false, while an instance of a derived class is passed on and
        /// compared by the virtual typed Equals.
        /// </summary>
        public override bool Equals(object obj)
        {
            // These two checks answer the null and same-reference cases before the cast, repeating
            // the checks of the typed overload.
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            return Equals(obj as Parabolrinnenkollektor);
        }

        /// <summary>
        /// Starts from the base hash and, for each value in turn, multiplies the running result by
        /// 397 and XORs in that value's hash, with 0 for null. Example: base hash 1, a null glass
        /// type and AnzahlRoehren 3 give 1*397^0 = 397, then 397*397 = 157609, and 157609^3 =
        /// 157610. Equal instances get equal hashes because the same values feed both methods.
        /// </summary>
        public override int GetHashCode()
        {
            // Repeated multiplication soon exceeds the int range; in the default unchecked context
            // it wraps around instead of throwing.
            int result = base.GetHashCode();
            result = (result*397) ^ (this._abdeckungGlasart != null ? this._abdeckungGlasart.GetHashCode() : 0);
            // The int is mixed in directly rather than through GetHashCode; for an int both give
            // the same number.
            result = (result*397) ^ (this._anzahlRoehren.HasValue ? this._anzahlRoehren.GetValueOrDefault() : 0);
            result = (result*397) ^ (this._dickeDaemmung.HasValue ? this._dickeDaemmung.GetValueOrDefault().GetHashCode() : 0);
            // The inherited Gewicht is hashed here because Equals compares it. If Equals stopped
            // comparing it while this line stayed, instances that are equal under Equals could
            // hash differently.
            result = (result*397) ^ (this.Gewicht.HasValue ? this.Gewicht.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamDiffus.HasValue ? this._iamDiffus.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml0.HasValue ? this._iaml0.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml1.HasValue ? this._iaml1.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml10.HasValue ? this._iaml10.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml11.HasValue ? this._iaml11.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml12.HasValue ? this._iaml12.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml13.HasValue ? this._iaml13.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml14.HasValue ? this._iaml14.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml15.HasValue ? this._iaml15.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml16.HasValue ? this._iaml16.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml17.HasValue ? this._iaml17.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml18.HasValue ? this._iaml18.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml2.HasValue ? this._iaml2.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml3.HasValue ? this._iaml3.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml4.HasValue ? this._iaml4.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml5.HasValue ? this._iaml5.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml6.HasValue ? this._iaml6.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml7.HasValue ? this._iaml7.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml8.HasValue ? this._iaml8.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iaml9.HasValue ? this._iaml9.GetValueOrDefault().GetHashCode() : 0);
            // The q series starts here, again in the order 0, 1, 10 to 18, then 2 to 9.
            result = (result*397) ^ (this._iamq0.HasValue ? this._iamq0.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq1.HasValue ? this._iamq1.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq10.HasValue ? this._iamq10.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq11.HasValue ? this._iamq11.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq12.HasValue ? this._iamq12.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq13.HasValue ? this._iamq13.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq14.HasValue ? this._iamq14.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq15.HasValue ? this._iamq15.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq16.HasValue ? this._iamq16.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq17.HasValue ? this._iamq17.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq18.HasValue ? this._iamq18.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq2.HasValue ? this._iamq2.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq3.HasValue ? this._iamq3.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq4.HasValue ? this._iamq4.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq5.HasValue ? this._iamq5.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq6.HasValue ? this._iamq6.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq7.HasValue ? this._iamq7.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq8.HasValue ? this._iamq8.GetValueOrDefault().GetHashCode() : 0);
            result = (result*397) ^ (this._iamq9.HasValue ? this._iamq9.GetValueOrDefault().GetHashCode() : 0);
            // Last value mixed in. The hash depends on every settable property, so an instance
            // must not be changed while it is stored in a hash-based set or used as a dictionary
            // key.
            result = (result*397) ^ (this._stillstandstemperatur.HasValue ? this._stillstandstemperatur.GetValueOrDefault().GetHashCode() : 0);
            return result;
        }
    }
}
