/*
 * Holds an ID, a name and an update time, with value equality and a matching hash over all three.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Heatpump
{
    [Serializable, ComVisible(true)]
    public class Pruefnorm : IEquatable<Pruefnorm>
    {

        /// <summary>
        /// Gets or sets int ID
        /// </summary>
        public virtual int ID { get; set; }

        /// <summary>
        /// Gets or sets string Name
        /// </summary>
        public virtual string Name { get; set; }

        /// <summary>
        /// Gets or sets DateTime UpdatedAt
        /// </summary>
        public virtual DateTime UpdatedAt { get; set; }


        public virtual bool Equals(Pruefnorm other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // The static Equals on Name treats two null names as equal and a null against a
            // non-null name as unequal.
            return other.ID == ID && Equals(other.Name, Name) && other.UpdatedAt.Equals(UpdatedAt);
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // This is an exact type check, so an instance of a subclass never equals a plain
            // Pruefnorm, even with the same three values.
            if (obj.GetType() != typeof (Pruefnorm)) return false;
            return Equals((Pruefnorm) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Starts from ID and folds in each field by multiplying by 397 and XORing. For ID
                // 2 and a null Name, the step below gives 2*397 ^ 0 = 794. Unchecked lets the
                // products wrap instead of throwing.
                int result = ID;
                result = (result*397) ^ (Name != null ? Name.GetHashCode() : 0);
                result = (result*397) ^ UpdatedAt.GetHashCode();
                return result;
            }
        }
    }
}
