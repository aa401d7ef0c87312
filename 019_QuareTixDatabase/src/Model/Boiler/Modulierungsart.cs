/*
 * Gives a lookup record value equality: two instances are equal when ID, Kennung, Name and
 * UpdatedAt all match. GetHashCode mixes exactly those four fields, so equal instances hash alike
 * in dictionaries and sets. Because UpdatedAt takes part, two records that differ only in their
 * timestamp are unequal.
 */
using System;
using System.Runtime.InteropServices;
using NHibernate.Mapping.ByCode;

namespace QuareTix.Database.Model.Boiler
{
	[Serializable]
	[ComVisible(true)]
	public class Modulierungsart : IEquatable<Modulierungsart>
	{
		public virtual int ID { get; set; }
		public virtual string Name { get; set; }
		public virtual DateTime UpdatedAt { get; set; }
		public virtual int Kennung { get; set; }

		public virtual bool Equals(Modulierungsart other)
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
			// Only the exact type passes this check, so an instance of a class derived from
			// Modulierungsart is never equal here, even with the same field values.
			if (obj.GetType() != typeof (Modulierungsart))
				return false;
			return Equals((Modulierungsart) obj);
		}

		public override int GetHashCode()
		{
			int hashCode = ID;
			// Each step multiplies by 397 and XORs in the next field. For example, ID 1 and
			// Kennung 2 give 397 ^ 2 = 399. Overflow wraps silently in the default unchecked
			// context.
			hashCode = (hashCode*397) ^ Kennung;
			hashCode = (hashCode*397) ^ (Name != null ? Name.GetHashCode() : 0);
			hashCode = (hashCode*397) ^ UpdatedAt.GetHashCode();
			return hashCode;
		}
	}
}
