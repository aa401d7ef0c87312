/*
 * Defines a lookup record compared by value over ID, Kennung, Name and UpdatedAt, with a hash
 * built from the same four fields so equal instances land in the same bucket. A null Name equals
 * only another null Name and hashes as 0.
 */
using System;
using System.Runtime.InteropServices;
using NHibernate.Mapping.ByCode;

namespace QuareTix.Database.Model.Boiler
{
	[Serializable]
	[ComVisible(true)]
	public class Nachheizungstyp : IEquatable<Nachheizungstyp>
	{
		public virtual int ID { get; set; }
		public virtual string Name { get; set; }
		public virtual DateTime UpdatedAt { get; set; }
		public virtual int Kennung { get; set; }

		public virtual bool Equals(Nachheizungstyp other)
		{
			if (ReferenceEquals(null, other))
				return false;
			if (ReferenceEquals(this, other))
				return true;

			return (other.ID == ID) &&
				(other.Kennung == Kennung) &&
				Equals(other.Name, Name) && (other.UpdatedAt.Equals(UpdatedAt));
		}

		public override bool Equals(object obj)
		{
			if (ReferenceEquals(null, obj))
				return false;
			if (ReferenceEquals(this, obj))
				return true;
			// A derived type fails this exact-type test and the method returns false without
			// comparing any fields.
			if (obj.GetType() != typeof (Nachheizungstyp))
				return false;
			return Equals((Nachheizungstyp) obj);
		}

		public override int GetHashCode()
		{
			int hashCode = ID;
			// This is the same 397 multiply-and-XOR chain as Modulierungsart, so a Nachheizungstyp
			// and a Modulierungsart with equal fields hash alike but never compare equal.
			hashCode = (hashCode*397) ^ Kennung;
			hashCode = (hashCode*397) ^ (Name != null ? Name.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ UpdatedAt.GetHashCode();
			return hashCode;
		}
	}
}
