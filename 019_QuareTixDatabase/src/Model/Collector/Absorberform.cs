/*
 * Lookup record with an integer ID, a name and an UpdatedAt timestamp, treated as equal when all
 * three match.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Collector
{
    [Serializable]
    [ComVisible(true)]
    public class Absorberform : IEquatable<Absorberform>
    {
        #region Properties

        public virtual int ID { get; set; }
        public virtual String Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        #endregion
        
        #region Implementation of IEquatable<Absorberform>
        
        /// <summary>
        /// Compares ID, Name and UpdatedAt. Name uses static object.Equals, so two nulls are equal.
        /// A change to any field, including the timestamp, breaks equality.
        /// </summary>
        public virtual bool Equals(Absorberform other)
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
            // An exact type check, so objects of any derived class always compare unequal here.
            if( obj.GetType() != typeof(Absorberform) ) return false;
            return Equals( (Absorberform) obj );
        }

        public override int GetHashCode()
        {
            // Mixes the three fields that Equals compares. Changing UpdatedAt changes the hash, so
            // an instance should not be altered while it sits in a hashed collection.
            int result = ID;
            result = (result * 397) ^ (Name != null ? Name.GetHashCode() : 0);
            result = (result * 397) ^ UpdatedAt.GetHashCode();
            return result;
        }
        #endregion
    }
}
