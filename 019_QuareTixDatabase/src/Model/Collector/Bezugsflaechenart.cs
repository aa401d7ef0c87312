using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Collector
{
    /// <summary>
    /// A lookup entry compared on all three fields; the hash uses the same fields so equal entries
    /// hash alike.
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class Bezugsflaechenart : IEquatable<Bezugsflaechenart>
    {
        #region Properties

        public virtual int ID { get; set; }
        public virtual String Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        #endregion
        
        #region Implementation of IEquatable<Bezugsflaechenart>
        
        public virtual bool Equals(Bezugsflaechenart other)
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
            // The exact type check makes equality fail for a derived or proxied instance.
            if( obj.GetType() != typeof(Bezugsflaechenart) ) return false;
            return Equals( (Bezugsflaechenart) obj );
        }

        public override int GetHashCode()
        {
            int result = ID;
            result = (result * 397) ^ (Name != null ? Name.GetHashCode() : 0);
            result = (result * 397) ^ UpdatedAt.GetHashCode();
            return result;
        }
        #endregion
    }
}
