/*
 * Lookup record holding an integer ID, a name and an UpdatedAt timestamp, with value equality over
 * those three.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Collector
{
    [Serializable]
    [ComVisible(true)]
    public class Absorberbeschichtung : IEquatable<Absorberbeschichtung>
    {
        #region Properties

        public virtual int ID { get; set; }
        public virtual String Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        #endregion
        
        #region Implementation of IEquatable<Absorberbeschichtung>

        /// <summary>
        /// All three fields must match for equality. A null Name matches only another null Name,
        /// and a differing timestamp alone makes two records unequal.
        /// </summary>
        public virtual bool Equals(Absorberbeschichtung other)
        {
            if( ReferenceEquals( null, other ) ) return false;
            if( ReferenceEquals( this, other ) ) return true;
            return other.ID == ID 
                && Equals( other.Name, Name ) 
                && other.UpdatedAt.Equals( UpdatedAt );
        }

        public override bool Equals(object obj)
        {
            if( ReferenceEquals( null, obj ) ) return false;
            if( ReferenceEquals( this, obj ) ) return true;
            // Only the exact type passes, so derived instances are rejected before any field
            // comparison.
            if( obj.GetType() != typeof(Absorberbeschichtung) ) return false;
            return Equals( (Absorberbeschichtung) obj );
        }

        public override int GetHashCode()
        {
            // Hash of ID, Name and UpdatedAt, the fields Equals uses, combined with the 397
            // multiply-and-XOR pattern. For example, ID 2 with a null Name gives 794 after the
            // Name step.
            int result = ID;
            result = (result * 397) ^ (Name != null ? Name.GetHashCode() : 0);
            result = (result * 397) ^ UpdatedAt.GetHashCode();
            return result;
        }
        #endregion
    }
}
