/*
 * Lookup record made of an integer ID, a name and a change timestamp, compared by value over all
 * three.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Collector
{
    [Serializable]
    [ComVisible(true)]
    public class AbdeckungGlasart : IEquatable<AbdeckungGlasart>
    {
        #region Properties

        public virtual int ID { get; set; }
        public virtual String Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        #endregion

        #region Implementation of IEquatable<AbdeckungGlasart>
        
        /// <summary>
        /// Equal only when ID, Name and UpdatedAt all match. Two null names count as equal, but the
        /// same ID with a different timestamp counts as different.
        /// </summary>
        public virtual bool Equals(AbdeckungGlasart other)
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
            // Requires the exact type, so an instance of a derived class is never equal to this
            // one, even with identical fields.
            if( obj.GetType() != typeof(AbdeckungGlasart) ) return false;
            return Equals( (AbdeckungGlasart) obj );
        }

        public override int GetHashCode()
        {
            // Folds in the same three fields that Equals compares, multiplying by 397 and XOR-ing,
            // and int overflow wraps around. For ID 1 and a null Name, the first two steps give 1
            // and then 397.
            int result = ID;
            result = (result * 397) ^ (Name != null ? Name.GetHashCode() : 0);
            result = (result * 397) ^ UpdatedAt.GetHashCode();
            return result;
        }
        #endregion
    }
}
