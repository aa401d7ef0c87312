/*
 * Holds a heat source entry and compares entries by value. ID, Name and UpdatedAt must all match,
 * and GetHashCode mixes the same three fields so that equal entries hash alike.
 */
using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Heatpump
{
    /// <summary>
    /// Heat source lookup entry (table Heatpump_Waermequellen).
    /// </summary>
    [Serializable, ComVisible(true)]
    public class Waermequelle : IEquatable<Waermequelle>
    {
        public virtual int ID { get; set; }
        public virtual string Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }

        public virtual bool Equals(Waermequelle other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            return other.ID == ID && Equals(other.Name, Name) && other.UpdatedAt.Equals(UpdatedAt);
        }

        public override bool Equals(object obj)
        {
            // Through the as cast, a null or an object of another type reaches the typed Equals as
            // null, and that counts as not equal.
            return Equals(obj as Waermequelle);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                int result = ID;
                // Multiplying by the prime 397 before each XOR makes the order of the fields
                // matter, and a null Name contributes 0. The unchecked block lets the product wrap
                // around instead of throwing.
                result = (result*397) ^ (Name != null ? Name.GetHashCode() : 0);
                result = (result*397) ^ UpdatedAt.GetHashCode();
                return result;
            }
        }
    }
}
