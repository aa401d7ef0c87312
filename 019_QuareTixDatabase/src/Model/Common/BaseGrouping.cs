/*
 * Abstract base for groupings that carry an ID, a version, an update time, a user-defined flag and
 * an owning Product. Equality and hashing cover all five, and a copy routine gives each clone a
 * new identity.
 */
namespace QuareTix.Database.Model.Common {
   using System;
   using System.Runtime.InteropServices;
   using System.Xml.Serialization;
   using Helper;

   [Serializable]
   [ComVisible(true)]
   public abstract class BaseGrouping : IEquatable<BaseGrouping> {
      // Fields, Properties
      public virtual Guid ID { get; set; }
      public virtual int Version { get; set; }
      public virtual DateTime UpdatedAt { get; set; }
      public virtual bool Userdefined { get; set; }
      /// <summary>
      /// XmlSerializer skips this property, so Product is not part of the XML form.
      /// </summary>
      [XmlIgnore]
      public virtual Product Product { get; set; }

      /// <summary>
      /// Clones through ObjectCloner, then sets a fresh Guid, the flag and the owner. Because the
      /// ID changes, the copy does not equal its source under Equals, and its Version restarts at
      /// 0.
      /// </summary>
      protected virtual BaseGrouping CreateCopy(Product product, bool userdefined) {
         var copy = ObjectCloner.Clone(this);
         copy.ID = Guid.NewGuid();
         copy.Userdefined = userdefined;
         copy.Product = product;
         return copy.ResetVersion();
      }
      
      #region IEquatable<BaseGrouping> Members
      public bool Equals(BaseGrouping other) {
         if (ReferenceEquals(null, other)) {
            return false;
         }
         if (ReferenceEquals(this, other)) {
            return true;
         }
         return other.ID.Equals(ID) && Equals(other.Product, Product) && other.UpdatedAt.Equals(UpdatedAt) && other.Userdefined.Equals(Userdefined) && other.Version == Version;
      }
      #endregion
      #region Substantive Equality Members
      public override bool Equals(object obj) {
         if (ReferenceEquals(null, obj)) {
            return false;
         }
         if (ReferenceEquals(this, obj)) {
            return true;
         }
         // Requires an exact runtime type match, so two different subclasses with identical fields
         // are unequal.
         if (obj.GetType() != GetType()) {
            return false;
         }
         return Equals((BaseGrouping) obj);
      }
      public override int GetHashCode() {
         unchecked {
            var result = ID.GetHashCode();
            result = (result*397) ^ (Product != null ? Product.GetHashCode() : 0);
            result = (result*397) ^ UpdatedAt.GetHashCode();
            result = (result*397) ^ Userdefined.GetHashCode();
            result = (result*397) ^ Version;
            return result;
         }
      }
      #endregion

      /// <summary>
      /// Returns this so CreateCopy can reset the version and return the copy in one expression.
      /// </summary>
      public virtual BaseGrouping ResetVersion() {
         Version = 0;
         return this;
      }
   }
}
