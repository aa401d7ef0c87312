/*
 * Models an air collector product. Luftkollektor extends Product with nullable measured values,
 * certification flags and a reference to its kind, Luftkollektorart, which supplies the
 * ProductType name. Both classes define value equality over their data fields. Each GetHashCode
 * folds in exactly the fields its Equals compares, so equal instances hash alike in sets and
 * dictionaries. Luftkollektor compares the inherited Product fields first, then its own.
 */
using System;
using QuareTix.Database.Model.Common;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.AirCollector
{
    [Serializable]
    [ComVisible(true)]
    public class Luftkollektor: Product, IEquatable<Luftkollektor>
    {
        /// <summary>
        /// Null means the value is not given. In Equals two nulls match, while a null and any
        /// value, even 0, do not.
        /// </summary>
        public virtual bool? SolarKeymark { get; set; }
        public virtual bool? TestReport { get; set; }
        public virtual bool? SRCC { get; set; }
        public virtual double? Bruttoflaeche { get; set; }
        public virtual double? Bezugsflaeche { get; set; }
        public virtual double? Laenge { get; set; }
        public virtual double? Breite { get; set; }
        public virtual double? Hoehe { get; set; }
        public virtual double? Gewicht { get; set; }
        public virtual double? Kollektorvolumen { get; set; }
        public virtual double? SpezWaermekapazitaet { get; set; }
        public virtual double? Eta { get; set; }
        public virtual double? Verlustkoeff { get; set; }
        public virtual double? QuadVerlustkoeff { get; set; }
        public virtual string Rahmenfarbe { get; set; }
        public virtual int Module { get; set; }
        public virtual double? KorrekturfaktorFuerEta { get; set; }
        public virtual double? MinVolumenstrom { get; set; }
        public virtual double? MaxVolumenstrom { get; set; }
        /// <summary>
        /// The collector's kind, compared and hashed through Luftkollektorart's own overrides.
        /// </summary>
        public virtual Luftkollektorart Luftkollektorart { get; set; }
        public virtual double? IngrierterVentilatorVolumenstrom { get; set; }
        public virtual double? Leckage { get; set; }
        public virtual double? IamDiffus { get; set; }
        public virtual double? Iam50Grad { get; set; }

        /// <summary>
        /// Der Name der Luftkollektorart
        /// </summary>
        public override string ProductType
        {
            // Requires Luftkollektorart to be set: with a null kind, reading ProductType throws
            // NullReferenceException.
            get { return Luftkollektorart.Name; }
        }

        /// <summary>
        /// Die Vorgabe der Class-ID des COM-Objektes aus der TSol-AcitveX-Komponenten
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID
        {
            // A fixed value for every instance. XmlIgnore keeps it out of serialized XML, so it is
            // never read back from a file.
            get { return "TSolarAirCollector"; }
        }



        #region equals and hashcode
        /// <summary>
        /// The base call resolves to Product.Equals(Product) because Luftkollektor converts to
        /// Product, so the shared fields are checked first. Nullable doubles are compared with
        /// Equals, not ==, so NaN equals NaN here, and null equals only null. Strings and the kind
        /// go through static object.Equals, which accepts nulls on either side.
        /// </summary>
        public virtual bool Equals(Luftkollektor other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            return base.Equals(other) && other.Bezugsflaeche.Equals(Bezugsflaeche) && other.Breite.Equals(Breite) && other.Bruttoflaeche.Equals(Bruttoflaeche) && other.Eta.Equals(Eta) && other.Gewicht.Equals(Gewicht) && other.Hoehe.Equals(Hoehe) && other.Iam50Grad.Equals(Iam50Grad) && other.IamDiffus.Equals(IamDiffus) && other.IngrierterVentilatorVolumenstrom.Equals(IngrierterVentilatorVolumenstrom) && other.Kollektorvolumen.Equals(Kollektorvolumen) && other.KorrekturfaktorFuerEta.Equals(KorrekturfaktorFuerEta) && other.Laenge.Equals(Laenge) && other.Leckage.Equals(Leckage) && Equals(other.Luftkollektorart, Luftkollektorart) && other.MaxVolumenstrom.Equals(MaxVolumenstrom) && other.MinVolumenstrom.Equals(MinVolumenstrom) && other.QuadVerlustkoeff.Equals(QuadVerlustkoeff) && Equals(other.Rahmenfarbe, Rahmenfarbe) && other.SolarKeymark.Equals(SolarKeymark) && other.SpezWaermekapazitaet.Equals(SpezWaermekapazitaet) && other.SRCC.Equals(SRCC) && other.TestReport.Equals(TestReport) && other.Verlustkoeff.Equals(Verlustkoeff);
        }

        /// <summary>
        /// The as-cast yields null for a plain Product or any other product type, so such objects
        /// are never equal to a Luftkollektor.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            return Equals(obj as Luftkollektor);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Starts from the Product hash so the inherited fields count. Each step multiplies
                // by 397 and XORs the next field's hash, and unchecked lets the product wrap on
                // overflow instead of throwing.
                int result = base.GetHashCode();
                // A null value adds 0, the same as 0.0, whose hash is 0. A null and a 0.0 area
                // therefore hash alike, yet Equals keeps them apart, which a hash collision
                // allows.
                result = (result*397) ^ (this.Bezugsflaeche.HasValue ? this.Bezugsflaeche.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Breite.HasValue ? this.Breite.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Bruttoflaeche.HasValue ? this.Bruttoflaeche.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Eta.HasValue ? this.Eta.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Gewicht.HasValue ? this.Gewicht.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Hoehe.HasValue ? this.Hoehe.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Iam50Grad.HasValue ? this.Iam50Grad.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.IamDiffus.HasValue ? this.IamDiffus.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.IngrierterVentilatorVolumenstrom.HasValue ? this.IngrierterVentilatorVolumenstrom.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Kollektorvolumen.HasValue ? this.Kollektorvolumen.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.KorrekturfaktorFuerEta.HasValue ? this.KorrekturfaktorFuerEta.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Laenge.HasValue ? this.Laenge.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Leckage.HasValue ? this.Leckage.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Luftkollektorart != null ? this.Luftkollektorart.GetHashCode() : 0);
                result = (result*397) ^ (this.MaxVolumenstrom.HasValue ? this.MaxVolumenstrom.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.MinVolumenstrom.HasValue ? this.MinVolumenstrom.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.QuadVerlustkoeff.HasValue ? this.QuadVerlustkoeff.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Rahmenfarbe != null ? Rahmenfarbe.GetHashCode() : 0);
                result = (result*397) ^ (this.SolarKeymark.HasValue ? this.SolarKeymark.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.SpezWaermekapazitaet.HasValue ? this.SpezWaermekapazitaet.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.SRCC.HasValue ? this.SRCC.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.TestReport.HasValue ? this.TestReport.Value.GetHashCode() : 0);
                result = (result*397) ^ (this.Verlustkoeff.HasValue ? this.Verlustkoeff.Value.GetHashCode() : 0);
                return result;
            }
        }
        #endregion
    }

    /// <summary>
    /// Kind of air collector, identified by ID and Kennung and named by Name. Two kinds are equal
    /// only when all four fields match.
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class Luftkollektorart: IEquatable<Luftkollektorart>
    {
        public virtual int ID { get; set; }
        public virtual string Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        public virtual int Kennung { get; set; }


        #region equals and hashcode

        public virtual bool Equals(Luftkollektorart other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // UpdatedAt is part of equality, so two loads of the same ID with different timestamps
            // compare unequal.
            return other.ID == ID && other.Kennung == Kennung && Equals(other.Name, Name) && other.UpdatedAt.Equals(UpdatedAt);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // An exact type check: an instance of a subclass of Luftkollektorart is never equal
            // through this overload, even with identical fields.
            if (obj.GetType() != typeof (Luftkollektorart)) return false;
            return Equals((Luftkollektorart) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Example: with ID 1 and Kennung 2, the second step gives (1*397)^2 = 397^2 = 399,
                // before Name and UpdatedAt are folded in.
                int result = ID;
                result = (result*397) ^ Kennung;
                result = (result*397) ^ (this.Name != null ? Name.GetHashCode() : 0);
                result = (result*397) ^ UpdatedAt.GetHashCode();
                return result;
            }
        }
        #endregion
    }
}
