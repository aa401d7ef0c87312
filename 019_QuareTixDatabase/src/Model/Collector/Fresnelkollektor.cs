/*
 * Models a collector type derived from Kollektor as a set of optional numeric settings, a cover
 * glass kind and two fixed read-only values, and gives it field-by-field value equality. The typed
 * Equals first asks the base class, then compares AbdeckungGlasart through the static
 * object.Equals and each nullable number in turn, stopping at the first mismatch. Equals(object)
 * passes into the typed overload through an as-cast. GetHashCode folds the base hash and the same
 * fields, so a field added to one of the two methods has to be added to the other to keep equal
 * objects hashing alike.
 */
namespace QuareTix.Database.Model.Collector {
   using System;
   using System.Runtime.InteropServices;
   using System.Xml.Serialization;

   [Serializable]
   [ComVisible(true)]
   public class Fresnelkollektor : Kollektor, IEquatable<Fresnelkollektor> {
      /// <summary>
      /// Nullable, so an unset count stays null rather than 0; in GetHashCode null and 0 both
      /// contribute 0, and only Equals tells them apart.
      /// </summary>
      public virtual int? AnzahlRoehren { get; set; }
      public virtual double? DickeDaemmung { get; set; }
      /// <summary>
      /// Reference-typed and compared through static Equals, so a null on either side does not
      /// throw, and two nulls count as equal.
      /// </summary>
      public virtual AbdeckungGlasart AbdeckungGlasart { get; set; }
      public virtual double? Stillstandstemperatur { get; set; }
      public virtual double? IamDiffus { get; set; }
      /// <summary>
      /// Iaml0 to Iaml18 and Iamq0 to Iamq18 are separate nullable values with no array or index
      /// behind them, so each one is named individually in both Equals and GetHashCode.
      /// </summary>
      public virtual double? Iaml0 { get; set; }
      public virtual double? Iaml1 { get; set; }
      public virtual double? Iaml2 { get; set; }
      public virtual double? Iaml3 { get; set; }
      public virtual double? Iaml4 { get; set; }
      public virtual double? Iaml5 { get; set; }
      public virtual double? Iaml6 { get; set; }
      public virtual double? Iaml7 { get; set; }
      public virtual double? Iaml8 { get; set; }
      public virtual double? Iaml9 { get; set; }
      public virtual double? Iaml10 { get; set; }
      public virtual double? Iaml11 { get; set; }
      public virtual double? Iaml12 { get; set; }
      public virtual double? Iaml13 { get; set; }
      public virtual double? Iaml14 { get; set; }
      public virtual double? Iaml15 { get; set; }
      public virtual double? Iaml16 { get; set; }
      public virtual double? Iaml17 { get; set; }
      public virtual double? Iaml18 { get; set; }
      public virtual double? Iamq0 { get; set; }
      public virtual double? Iamq1 { get; set; }
      public virtual double? Iamq2 { get; set; }
      public virtual double? Iamq3 { get; set; }
      public virtual double? Iamq4 { get; set; }
      public virtual double? Iamq5 { get; set; }
      public virtual double? Iamq6 { get; set; }
      public virtual double? Iamq7 { get; set; }
      public virtual double? Iamq8 { get; set; }
      public virtual double? Iamq9 { get; set; }
      public virtual double? Iamq10 { get; set; }
      public virtual double? Iamq11 { get; set; }
      public virtual double? Iamq12 { get; set; }
      public virtual double? Iamq13 { get; set; }
      public virtual double? Iamq14 { get; set; }
      public virtual double? Iamq15 { get; set; }
      public virtual double? Iamq16 { get; set; }
      public virtual double? Iamq17 { get; set; }
      public virtual double? Iamq18 { get; set; }

      /// <summary>
      /// Constant string that is never stored; XmlIgnore keeps XmlSerializer from emitting it.
      /// </summary>
      [XmlIgnore]
      public string TSolCreatorClassID {
         get { return "TFresnelKollektor"; }
      }

      // Fields, Properties
      [XmlIgnore]
      public override KollektorTyp KollektorTyp {
         // Returns the Roehrenkollektor member whatever the property values are; XmlIgnore keeps
         // this computed value out of XML.
         get { return KollektorTyp.Roehrenkollektor; }
      }

      #region IEquatable<Fresnelkollektor> Members
      /// <summary>
      /// Virtual, so a derived class can widen the comparison; base.Equals(other) runs first, and
      /// through &amp;&amp; a false there skips every field check below.
      /// </summary>
      public virtual bool Equals(Fresnelkollektor other) {
         // A null argument is never equal, which also covers a failed as-cast arriving from
         // Equals(object).
         if (ReferenceEquals(null, other)) {
            return false;
         }
         // The same instance short-circuits past the base call and all field comparisons.
         if (ReferenceEquals(this, other)) {
            return true;
         }
         // Each Nullable.Equals is true when both sides are null or both hold equal values, and
         // false when only one side is null; for doubles it goes through double.Equals, so two NaN
         // values count as equal. The inherited Gewicht is compared here as well.
         return base.Equals(other) 
            && Equals(other.AbdeckungGlasart, AbdeckungGlasart)
            && other.AnzahlRoehren.Equals(AnzahlRoehren)
            && other.DickeDaemmung.Equals(DickeDaemmung)
            && other.Gewicht.Equals(Gewicht)
            && other.IamDiffus.Equals(IamDiffus)
            && other.Iaml0.Equals(Iaml0)
            && other.Iaml1.Equals(Iaml1)
            && other.Iaml10.Equals(Iaml10)
            && other.Iaml11.Equals(Iaml11)
            && other.Iaml12.Equals(Iaml12)
            && other.Iaml13.Equals(Iaml13)
            && other.Iaml14.Equals(Iaml14)
            && other.Iaml15.Equals(Iaml15)
            && other.Iaml16.Equals(Iaml16)
            && other.Iaml17.Equals(Iaml17)
            && other.Iaml18.Equals(Iaml18)
            && other.Iaml2.Equals(Iaml2)
            && other.Iaml3.Equals(Iaml3)
            && other.Iaml4.Equals(Iaml4)
            && other.Iaml5.Equals(Iaml5)
            && other.Iaml6.Equals(Iaml6)
            && other.Iaml7.Equals(Iaml7)
            && other.Iaml8.Equals(Iaml8)
            && other.Iaml9.Equals(Iaml9)
            && other.Iamq0.Equals(Iamq0)
            && other.Iamq1.Equals(Iamq1)
            && other.Iamq10.Equals(Iamq10)
            && other.Iamq11.Equals(Iamq11)
            && other.Iamq12.Equals(Iamq12)
            && other.Iamq13.Equals(Iamq13)
            && other.Iamq14.Equals(Iamq14)
            && other.Iamq15.Equals(Iamq15)
            && other.Iamq16.Equals(Iamq16)
            && other.Iamq17.Equals(Iamq17)
            && other.Iamq18.Equals(Iamq18)
            && other.Iamq2.Equals(Iamq2)
            && other.Iamq3.Equals(Iamq3)
            && other.Iamq4.Equals(Iamq4)
            && other.Iamq5.Equals(Iamq5)
            && other.Iamq6.Equals(Iamq6)
            && other.Iamq7.Equals(Iamq7)
            && other.Iamq8.Equals(Iamq8)
            && other.Iamq9.Equals(Iamq9)
            && other.Stillstandstemperatur.Equals(Stillstandstemperatur);         
      }
      #endregion
      #region Substantive Equality Members
      /// <summary>
      /// Unlike BaseGrouping.Equals(object), this makes no exact-type check; the as-cast below lets
      /// any object that is a Fresnelkollektor or derives from it reach the typed comparison.
      /// </summary>
      public override bool Equals(object obj) {
         if (ReferenceEquals(null, obj)) {
            return false;
         }
         if (ReferenceEquals(this, obj)) {
            return true;
         }
         // An object of any other type becomes null here, and the typed overload returns false for
         // it.
         return Equals(obj as Fresnelkollektor);
      }

      /// <summary>
      /// Covers the same fields as the typed Equals, so objects that compare equal give equal
      /// hashes as long as the base class keeps its own pair consistent.
      /// </summary>
      public override int GetHashCode() {
         // unchecked lets the repeated multiplication by 397 wrap on overflow instead of throwing,
         // even in a build with overflow checking turned on.
         unchecked {
            var result = base.GetHashCode();
            // Each step sets result to result*397 xor the field's hash, using 0 for a null.
            // Example: a base hash of 1 and a null AbdeckungGlasart give 397; an AnzahlRoehren of
            // 3 on the next line then gives 157609 xor 3 = 157610.
            result = (result*397) ^ (AbdeckungGlasart != null ? AbdeckungGlasart.GetHashCode() : 0);
            // The int value serves directly as its hash, which matches int.GetHashCode.
            result = (result*397) ^ (AnzahlRoehren.HasValue ? AnzahlRoehren.Value : 0);
            result = (result*397) ^ (DickeDaemmung.HasValue ? DickeDaemmung.Value.GetHashCode() : 0);
            // The inherited Gewicht is hashed here as well, matching its check in Equals.
            result = (result*397) ^ (Gewicht.HasValue ? Gewicht.Value.GetHashCode() : 0);
            result = (result*397) ^ (IamDiffus.HasValue ? IamDiffus.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml0.HasValue ? Iaml0.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml1.HasValue ? Iaml1.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml10.HasValue ? Iaml10.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml11.HasValue ? Iaml11.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml12.HasValue ? Iaml12.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml13.HasValue ? Iaml13.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml14.HasValue ? Iaml14.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml15.HasValue ? Iaml15.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml16.HasValue ? Iaml16.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml17.HasValue ? Iaml17.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml18.HasValue ? Iaml18.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml2.HasValue ? Iaml2.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml3.HasValue ? Iaml3.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml4.HasValue ? Iaml4.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml5.HasValue ? Iaml5.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml6.HasValue ? Iaml6.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml7.HasValue ? Iaml7.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml8.HasValue ? Iaml8.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iaml9.HasValue ? Iaml9.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq0.HasValue ? Iamq0.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq1.HasValue ? Iamq1.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq10.HasValue ? Iamq10.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq11.HasValue ? Iamq11.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq12.HasValue ? Iamq12.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq13.HasValue ? Iamq13.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq14.HasValue ? Iamq14.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq15.HasValue ? Iamq15.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq16.HasValue ? Iamq16.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq17.HasValue ? Iamq17.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq18.HasValue ? Iamq18.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq2.HasValue ? Iamq2.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq3.HasValue ? Iamq3.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq4.HasValue ? Iamq4.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq5.HasValue ? Iamq5.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq6.HasValue ? Iamq6.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq7.HasValue ? Iamq7.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq8.HasValue ? Iamq8.Value.GetHashCode() : 0);
            result = (result*397) ^ (Iamq9.HasValue ? Iamq9.Value.GetHashCode() : 0);
            // This field is folded in last, so it is xored in without being multiplied by 397.
            result = (result*397) ^ (Stillstandstemperatur.HasValue ? Stillstandstemperatur.Value.GetHashCode() : 0);
            return result;
         }
      }
      #endregion
   }
}
