/*
 * Models one measured point of a Waermepumpe: input values, heating and electric output, a flag
 * for the rated-output point, and a back-reference to the owning unit. CopyWithWaermepumpe makes a
 * copy tied to another owner, with a fresh ID and version 0. Equality covers every field including
 * the owner. This stays finite because Waermepumpe's own equality leaves out its child sets.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Helper;

namespace QuareTix.Database.Model.Heatpump
{
    [Serializable, ComVisible(true)]
    public class Pruefpunkt : IEquatable<Pruefpunkt>
    {
        public virtual Guid ID { get; set; }
        public virtual int Version { get; set; }
        public virtual string Name { get; set; }
        public virtual string Description { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
        public virtual bool Userdefined { get; set; }

        /// <summary>
        /// Back-reference to the owner, kept out of XML; Waermepumpe.PruefpunkteSerialized restores
        /// it when points are read back.
        /// </summary>
        [XmlIgnore]
        public virtual Waermepumpe Waermepumpe { get; set; }

        public virtual int Idx { get; set; }
        public virtual double TInQuelle { get; set; }
        public virtual double TOutSenke { get; set; }
        public virtual double? TInSenke { get; set; }
        public virtual double Heizleistung { get; set; }
        public virtual double ElLeistung { get; set; }

        /// <summary>
        /// Gets or sets bool Nennleistungspunkt
        /// </summary>
        public virtual bool? Nennleistungspunkt { get; set; }


        public virtual Pruefpunkt CopyWithWaermepumpe(Waermepumpe waermepumpe, bool userdefined)
        {
            // The clone still carries the original ID and owner, so both are replaced before the
            // copy is handed out.
            var copy = ObjectCloner.Clone(this);
            copy.ID = Guid.NewGuid();
            copy.Userdefined = userdefined;
            copy.Waermepumpe = waermepumpe;
            
            // Version is reset last and before the caller adds the copy to any set. The hash
            // includes Version, ID and whether an owner is set, so it is final when the copy is
            // filed.
            return copy.ResetVersion();
        }

        public virtual bool Equals(Pruefpunkt other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Plain doubles are compared with ==, nullable ones with Equals, and the owner by
            // Waermepumpe equality rather than by reference.
            return Equals(other.Description, Description) && other.ElLeistung == ElLeistung && other.Heizleistung == Heizleistung && other.ID.Equals(ID) && other.Idx == Idx && Equals(other.Name, Name) && other.Nennleistungspunkt.Equals(Nennleistungspunkt) && other.TInQuelle == TInQuelle && other.TInSenke.Equals(TInSenke) && other.TOutSenke == TOutSenke && other.UpdatedAt.Equals(UpdatedAt) && other.Userdefined.Equals(Userdefined) && other.Version == Version && Equals(other.Waermepumpe, Waermepumpe);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            if (obj.GetType() != typeof (Pruefpunkt)) return false;
            return Equals((Pruefpunkt) obj);
        }

        /// <summary>
        /// Includes only whether an owner is set, not the owner's hash. Setting or clearing
        /// Waermepumpe while this point is in a hashed set leaves it filed under its old hash.
        /// </summary>
        public override int GetHashCode()
        {
            unchecked
            {
                int result = (Description != null ? Description.GetHashCode() : 0);
                result = (result*397) ^ ElLeistung.GetHashCode();
                result = (result*397) ^ Heizleistung.GetHashCode();
                result = (result*397) ^ ID.GetHashCode();
                result = (result*397) ^ Idx;
                result = (result*397) ^ (Name != null ? Name.GetHashCode() : 0);
                result = (result*397) ^ Nennleistungspunkt.GetHashCode();
                result = (result*397) ^ TInQuelle.GetHashCode();
                result = (result*397) ^ TInSenke.GetHashCode();
                result = (result*397) ^ TOutSenke.GetHashCode();
                result = (result*397) ^ UpdatedAt.GetHashCode();
                result = (result*397) ^ Userdefined.GetHashCode();
                result = (result*397) ^ Version;
                result = (result*397) ^ (Waermepumpe != null ? 1 : 0);
                return result;
            }
        }

        public virtual Pruefpunkt ResetVersion()
        {
            // Returns this so calls can be chained, as CopyWithWaermepumpe does.
            Version = 0;
            return this;
        }
    }
}
