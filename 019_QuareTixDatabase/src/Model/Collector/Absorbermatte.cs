/*
 * Kollektor subtype that adds two nullable double values, IamDiffus and Iam50Grad, and reports
 * KollektorTyp.Absorbermatte. Equality and hashing extend the base class's own results with those
 * two values.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace QuareTix.Database.Model.Collector
{
    [Serializable]
    [ComVisible(true)]
    public class Absorbermatte : Kollektor, IEquatable<Absorbermatte>
    {
        #region Properties

        public virtual double? IamDiffus { get; set; }
        public virtual double? Iam50Grad { get; set; }

        /// <summary>
        /// Fixed text kept out of XML by XmlIgnore. It has no setter and is not virtual.
        /// </summary>
        [XmlIgnore]
        public string TSolCreatorClassID
        {
            get { return "TAbsorberMatte"; }
        }
        
        /// <summary>
        /// Fixed per class, so the variant is identified without any stored field.
        /// </summary>
        public override KollektorTyp KollektorTyp
        {
            get { return  KollektorTyp.Absorbermatte; }
        }
        #endregion
        
        #region Implementation of IEquatable<Absorbermatte>

        /// <summary>
        /// Relies first on Kollektor's Equals and then on both nullable values. Two nulls compare
        /// equal, while a null and a number do not.
        /// </summary>
        public virtual bool Equals(Absorbermatte other)
        {
            if( ReferenceEquals( null, other ) ) return false;
            if( ReferenceEquals( this, other ) ) return true;
            return base.Equals( other ) 
                    && other.IamDiffus.Equals( IamDiffus ) 
                    && other.Iam50Grad.Equals( Iam50Grad );
        }

        public override bool Equals(object obj)
        {
            if( ReferenceEquals( null, obj ) ) return false;
            if( ReferenceEquals( this, obj ) ) return true;
            // Uses as rather than an exact type check, so a further derived object is passed on.
            // Any other type becomes null and yields false.
            return Equals( obj as Absorbermatte );
        }

        public override int GetHashCode()
        {
            // Starts from the base hash and adds both values, with a missing value contributing 0.
            // A null therefore affects the hash the same way as 0.0.
            int result = base.GetHashCode();
            result = (result * 397) ^ (IamDiffus.HasValue ? IamDiffus.Value.GetHashCode() : 0);
            result = (result * 397) ^ (Iam50Grad.HasValue ? Iam50Grad.Value.GetHashCode() : 0);
            return result;
        }
        #endregion
    }
}
