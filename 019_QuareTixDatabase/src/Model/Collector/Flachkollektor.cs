/*
 * Kollektor subtype holding DickeDaemmung, references to three lookup records and a set of
 * optional numbers and yes/no flags, and it reports KollektorTyp.Flachkollektor. Equality and
 * hashing extend the base class with every one of these properties plus the inherited Gewicht. The
 * lookups are compared by their own field-wise Equals, so a lookup with a changed UpdatedAt makes
 * otherwise identical collectors unequal.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.Model.Collector
{
    [Serializable]
    [ComVisible(true)]
    public class Flachkollektor : Kollektor, IEquatable<Flachkollektor>
    {
        #region Properties

        public virtual double? DickeDaemmung { get; set; }
        public virtual AbdeckungGlasart AbdeckungGlasart { get; set; }
        public virtual Absorberbeschichtung Absorberbeschichtung { get; set; }
        public virtual Absorberform Absorberform { get; set; }
        public virtual double? Stillstandstemperatur { get; set; }
        public virtual bool? AufdachMontierbar { get; set; }
        public virtual bool? IndachMontierbar { get; set; }
        public virtual bool? AufgestaendertMontierbar { get; set; }
        public virtual bool? GedrehtMontierbar { get; set; }
        public virtual bool? FassadeMontierbar { get; set; }
        public virtual double? IamDiffus { get; set; }
        public virtual double? Iam50grad { get; set; }

        /// <summary>
        /// Fixed text excluded from XML serialization. It is not virtual and has no setter.
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID
        {
            get { return "TFlachKollektor"; }
        }
        
        /// <summary>
        /// Unlike in Absorbermatte, the type override here is also marked XmlIgnore.
        /// </summary>
        [XmlIgnore]
        public override KollektorTyp KollektorTyp
        {
            get { return KollektorTyp.Flachkollektor; }
        }
        #endregion
        
        #region Implementation of IEquatable<Flachkollektor>

        public virtual bool Equals(Flachkollektor other)
        {
            if( ReferenceEquals( null, other ) ) return false;
            if( ReferenceEquals( this, other ) ) return true;
            // Lookup references go through static object.Equals, which treats two nulls as equal
            // and otherwise calls the lookup's own Equals. Nullable values match when both are
            // null or both hold equal values. Gewicht is declared on the base type, not in this
            // class, yet it takes part here.
            return base.Equals( other ) && Equals( other.AbdeckungGlasart, AbdeckungGlasart )
                && Equals( other.Absorberbeschichtung, Absorberbeschichtung ) 
                && Equals( other.Absorberform, Absorberform ) 
                && other.AufdachMontierbar.Equals( AufdachMontierbar ) 
                && other.AufgestaendertMontierbar.Equals( AufgestaendertMontierbar ) 
                && other.DickeDaemmung.Equals( DickeDaemmung ) 
                && other.FassadeMontierbar.Equals( FassadeMontierbar ) 
                && other.GedrehtMontierbar.Equals( GedrehtMontierbar ) 
                && other.Gewicht.Equals( Gewicht ) 
                && other.Iam50grad.Equals( Iam50grad ) 
                && other.IamDiffus.Equals( IamDiffus ) 
                && other.IndachMontierbar.Equals( IndachMontierbar ) 
                && other.Stillstandstemperatur.Equals( Stillstandstemperatur );
        }

        public override bool Equals(object obj)
        {
            if( ReferenceEquals( null, obj ) ) return false;
            if( ReferenceEquals( this, obj ) ) return true;
            // The as cast lets any object derived from Flachkollektor through. Anything else
            // becomes null, and Equals(Flachkollektor) then returns false.
            return Equals( obj as Flachkollektor );
        }

        public override int GetHashCode()
        {
            // Hashes the same fields that Equals compares, so equal objects get equal hashes. For
            // the bool? flags, false hashes to 0 just like null, so switching a flag between null
            // and false leaves the hash unchanged while true changes it.
            int result = base.GetHashCode();
            result = (result * 397) ^ (AbdeckungGlasart != null ? AbdeckungGlasart.GetHashCode() : 0);
            result = (result * 397) ^ (Absorberbeschichtung != null ? Absorberbeschichtung.GetHashCode() : 0);
            result = (result * 397) ^ (Absorberform != null ? Absorberform.GetHashCode() : 0);
            result = (result * 397) ^ (AufdachMontierbar.HasValue ? AufdachMontierbar.Value.GetHashCode() : 0);
            result = (result * 397) ^ (AufgestaendertMontierbar.HasValue ? AufgestaendertMontierbar.Value.GetHashCode() : 0);
            result = (result * 397) ^ (DickeDaemmung.HasValue ? DickeDaemmung.Value.GetHashCode() : 0);
            result = (result * 397) ^ (FassadeMontierbar.HasValue ? FassadeMontierbar.Value.GetHashCode() : 0);
            result = (result * 397) ^ (GedrehtMontierbar.HasValue ? GedrehtMontierbar.Value.GetHashCode() : 0);
            result = (result * 397) ^ (Gewicht.HasValue ? Gewicht.Value.GetHashCode() : 0);
            result = (result * 397) ^ (Iam50grad.HasValue ? Iam50grad.Value.GetHashCode() : 0);
            result = (result * 397) ^ (IamDiffus.HasValue ? IamDiffus.Value.GetHashCode() : 0);
            result = (result * 397) ^ (IndachMontierbar.HasValue ? IndachMontierbar.Value.GetHashCode() : 0);
            result = (result * 397) ^ (Stillstandstemperatur.HasValue ? Stillstandstemperatur.Value.GetHashCode() : 0);
            return result;
        }
        #endregion
    }
}
