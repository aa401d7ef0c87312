/*
 * Holds one heat pump boundary record with a Guid identity, a version, a name, a description, an
 * update time, a user-defined flag, an index and the two values TGrenzQuelle and TGrenzSenke, plus
 * a reference to its Waermepumpe. CopyWithWaermepumpe turns a record into a new, unversioned
 * entity attached to another heat pump. Equality compares every stored field, and the hash code is
 * built to stay consistent with that comparison.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Entity;
using QuareTix.Database.Helper;

namespace QuareTix.Database.Model.Heatpump
{
    /// <summary>
    /// Domain entity class for the "Common_Einsatzgrenzen" database table class.
    /// 
    /// encapsulates information about boundaries for heatpump applications
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class Einsatzgrenze : IEquatable<Einsatzgrenze>
    {
        #region: Public properties

        private Guid _id;

        public virtual Guid ID
        {
            get { return _id; }
            set { _id = value; }
        }

        /// <summary>
        /// Included in equality and hash; ResetVersion sets it to 0 on copies.
        /// </summary>
        private int _version;

        public virtual int Version
        {
            get { return _version; }
            set { _version = value; }
        }

        private string _name;

        public virtual string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        private string _description;

        public virtual string Description
        {
            get { return _description; }
            set { _description = value; }
        }

        private DateTime _updatedAt;

        public virtual DateTime UpdatedAt
        {
            get { return _updatedAt; }
            set { _updatedAt = value; }
        }

        private bool _userdefined;

        public virtual bool Userdefined
        {
            get { return _userdefined; }
            set { _userdefined = value; }
        }

        private Waermepumpe _waermepumpe;

        /// <summary>
        /// XmlIgnore keeps the Waermepumpe reference out of XmlSerializer output; the remaining
        /// fields are still serialized.
        /// </summary>
        [XmlIgnore]
        public virtual Waermepumpe Waermepumpe
        {
            get { return _waermepumpe; }
            set { _waermepumpe = value; }
        }

        private int _idx;

        public virtual int Idx
        {
            get { return _idx; }
            set { _idx = value; }
        }

        private double _tGrenzQuelle;

        public virtual double TGrenzQuelle
        {
            get { return _tGrenzQuelle; }
            set { _tGrenzQuelle = value; }
        }

        private double _tGrenzSenke;

        public virtual double TGrenzSenke
        {
            get { return _tGrenzSenke; }
            set { _tGrenzSenke = value; }
        }

        #endregion

        #region: Public methods

        /// <summary>
        /// Copies the Einsatzgrenze and sets the waermepumpe
        /// </summary>
        /// <param name="waermepumpe"></param>
        /// <param name="userdefined"></param>
        /// <returns></returns>
        public virtual Einsatzgrenze CopyWithWaermepumpe(Waermepumpe waermepumpe, bool userdefined)
        {
            // Clones every field, then replaces the identity with a new Guid, the given
            // Userdefined flag and heat pump, and Version 0. The copy is therefore a new record
            // that does not equal its source.
            var copy = ObjectCloner.Clone(this);
            copy.ID = Guid.NewGuid();
            copy.Userdefined = userdefined;
            copy.Waermepumpe = waermepumpe;
            return copy.ResetVersion();
        }

        public virtual bool Equals(Einsatzgrenze other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Every stored field takes part. The static Equals used for Name, Description and
            // Waermepumpe treats two nulls as equal and a single null as unequal. For two non-null
            // heat pumps it defers to Waermepumpe's own Equals.
            return (other.ID.Equals(ID)) &&
                   (other.Version == Version) &&
                   (Equals(other.Name, Name)) &&
                   (Equals(other.Description, Description)) &&
                   (other.UpdatedAt.Equals(UpdatedAt)) &&
                   (other.Userdefined.Equals(Userdefined)) &&
                   (Equals(other.Waermepumpe, Waermepumpe)) &&
                   (other.Idx == Idx) &&
                   (other.TGrenzQuelle.Equals(TGrenzQuelle)) &&
                   (other.TGrenzSenke.Equals(TGrenzSenke));
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // Exact type check: through this overload, an instance of a class derived from
            // Einsatzgrenze never equals an Einsatzgrenze.
            if (obj.GetType() != typeof(Einsatzgrenze)) return false;
            return Equals((Einsatzgrenze)obj);
        }

        public override int GetHashCode()
        {
            // unchecked lets the multiply-by-397 steps wrap on overflow instead of throwing when
            // checked arithmetic is on.
            unchecked
            {
                // The hash reads mutable properties, so an instance must not be changed while it
                // is a key in a hash-based collection.
                int hashCode = ID.GetHashCode();
                hashCode = hashCode*397 ^ Version;
                hashCode = hashCode*397 ^ (Name != null ? Name.GetHashCode() : 0);
                hashCode = hashCode*397 ^ (Description != null ? Description.GetHashCode() : 0);
                hashCode = hashCode*397 ^ UpdatedAt.GetHashCode();
                hashCode = hashCode*397 ^ Userdefined.GetHashCode();
                // Only the presence of a heat pump is hashed, not its own hash. Objects equal
                // under Equals either both have a heat pump or both lack one, so the hash stays
                // consistent with Equals.
                hashCode = hashCode*397 ^ (Waermepumpe != null ? 1 : 0);
                hashCode = hashCode*397 ^ Idx;
                hashCode = hashCode*397 ^ TGrenzQuelle.GetHashCode();
                hashCode = hashCode*397 ^ TGrenzSenke.GetHashCode();
                return hashCode;
            }
        }

        /// <summary>
        /// Resets the version.
        /// </summary>
        /// <returns>The current instance, cast as an instance of type <see cref="Einsatzgrenze">Einsatzgrenze</see>.</returns>
        public virtual Einsatzgrenze ResetVersion()
        {
            // Returns this, so a call can be chained, as CopyWithWaermepumpe does.
            Version = 0;
            return this;
        }

        #endregion

        #region C'tors

        public Einsatzgrenze()
        {
        } 

        #endregion
    }
}
