/*
 * Base product type shared by concrete products such as Luftkollektor. It holds identity and
 * catalogue fields plus three Iesi sets of grouping entries, and each entry points back to its
 * product. For XML, each set is mirrored by an array property: the getter snapshots the set, and
 * the setter rebuilds it and relinks every entry to this product. Reflection helpers read and
 * write properties by name. CopyWithName produces a new, version-reset product whose entries come
 * from the original's.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Iesi.Collections.Generic;
using System.Xml.Serialization;
using System.Reflection;
using QuareTix.Database.Helper;
using System.Runtime.InteropServices;
using System.Globalization;

namespace QuareTix.Database.Model.Common
{
    [Serializable]
    [ComVisible(true)]
    public class Product: IEquatable<Product>
    {
        /// <summary>
        /// ResetVersion and CopyWithName enumerate these sets directly. The constructor fills them
        /// and only the setters can replace them.
        /// </summary>
        private Iesi.Collections.Generic.ISet<ProductGrouping> _productGroupings;
        private Iesi.Collections.Generic.ISet<ExclusiveAvailableProducts> _exclusiveAvailability;
        private Iesi.Collections.Generic.ISet<NotAvailableProducts> _nonAvailability;
        private Guid _ID;
        private int _Versionsnummer;
        private string _Name;
        private string _Beschreibung;
        private DateTime _AktualisiertAm;
        private bool _Userdefiniert;
        private int _HelpContextID;
        private bool _GardazoReady;

        /// <summary>
        /// The sets start empty, so enumerating them works on a freshly constructed product.
        /// </summary>
        public Product()
        {
            _productGroupings = new HashedSet<ProductGrouping>();
            _exclusiveAvailability = new HashedSet<ExclusiveAvailableProducts>();
            _nonAvailability = new HashedSet<NotAvailableProducts>();
        }

        public virtual Guid ID
        {
            get { return _ID; }
            set { _ID = value; }
        }

        /// <summary>
        /// Set to 0 by ResetVersion. It is part of Equals, so a product at version 0 differs from
        /// the same data at another version.
        /// </summary>
        public virtual int Version
        {
            get { return _Versionsnummer; }
            set { _Versionsnummer = value; }
        }

        public virtual string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        public virtual string Description
        {
            get { return _Beschreibung; }
            set { _Beschreibung = value; }
        }

        public virtual DateTime UpdatedAt
        {
            get { return _AktualisiertAm; }
            set { _AktualisiertAm = value; }
        }

        public virtual bool Userdefined
        {
            get { return _Userdefiniert; }
            set { _Userdefiniert = value; }
        }

        public virtual int HelpContextID
        {
            get { return _HelpContextID; }
            set { _HelpContextID = value; }
        }

        public virtual bool ReadyForSimulation
        {
            get { return _GardazoReady; }
            set { _GardazoReady = value; }
        }

        /// <summary>
        /// Derived, not stored: it is true exactly when Userdefined is false, so it cannot be set
        /// on its own.
        /// </summary>
        public virtual bool IsInGardazoComponentLibrary
        {
            get { return ! this.Userdefined; }
        }

        /// <summary>
        /// True if the company is used as "Standardhersteller".
        /// </summary>
        public virtual bool IsStandard
        {
            // Returns false when no Company is set, rather than throwing as CompanyName does.
            get { return (Company != null && Company.IsStandard); }
        }

        /// <summary>
        /// Alternativmethode zu ID.ToString() um ein Serialisieren zu ermöglichen, denn Guid 
        /// kann von System.Xml nicht serialisiert werden.
        /// </summary>
        /// <returns>Gibt die GUID als String zurück.</returns>
        public virtual string ID_ToString()
        {
            return ID.ToString();
        }

        public virtual Company Company { get; set; }
        public virtual bool Discontinued { get; set; }
        public virtual string PictureFilename { get; set; }

        #region Availability
        /// <summary>
        /// Set of ExclusiveAvailability
        /// </summary>
        [XmlIgnore]
        public virtual Iesi.Collections.Generic.ISet<ExclusiveAvailableProducts> ExclusiveAvailability
        {
            get { return _exclusiveAvailability; }
            set { _exclusiveAvailability = value; }
        }

        [XmlArray(ElementName = "ExclusiveAvailabilities")]
        [XmlArrayItem(typeof(ExclusiveAvailableProducts))]
        public virtual ExclusiveAvailableProducts[] ExclusiveAvailabilitySerialized
        {
            // Returns a fresh array on each read, so editing the array leaves the set unchanged.
            get
            {
                if (_exclusiveAvailability == null)
                    return null;

                return _exclusiveAvailability.ToArray();
            }
            set
            {
                if (value == null)
                {
                    // A null array leaves the field null rather than an empty set.
                    _exclusiveAvailability = null;
                    return;
                }

                // Each deserialized entry is linked to this product through its Product reference.
                // The entries are then copied into a new HashedSet, where entries equal by their
                // own Equals collapse into one.
                foreach (ExclusiveAvailableProducts exclusiveAvailableProducts in value)
                    SetCircularReference(exclusiveAvailableProducts);

                _exclusiveAvailability = new HashedSet<ExclusiveAvailableProducts>(value);
            }
        }


        /// <summary>
        /// Set of NotAvailableProducts
        /// </summary>
        [XmlIgnore]
        public virtual Iesi.Collections.Generic.ISet<NotAvailableProducts> NonAvailability
        {
            get { return _nonAvailability; }
            set { _nonAvailability = value; }
        }

        [XmlArray(ElementName = "NonAvailabilities")]
        [XmlArrayItem(typeof(NotAvailableProducts))]
        public virtual NotAvailableProducts[] NonAvailabilitySerialized
        {
            get
            {
                if (_nonAvailability == null)
                    return null;

                return _nonAvailability.ToArray();
            }
            set
            {
                if (value == null)
                {
                    _nonAvailability = null;
                    return;
                }

                // The same relinking and rebuilding as for exclusive availability, applied to the
                // non-availability entries.
                foreach (NotAvailableProducts notAvailableProducts in value)
                    SetCircularReference(notAvailableProducts);

                _nonAvailability = new HashedSet<NotAvailableProducts>(value);
            }
        }
        #endregion

        #region ProductGrouping
        /// <summary>
        /// Set of ProductGrouping
        /// </summary>
        [XmlIgnore]
        public virtual Iesi.Collections.Generic.ISet<ProductGrouping> ProductGroupings
        {
            get { return _productGroupings; }
            set { _productGroupings = value; }
        }

        [XmlArray(ElementName = "ProductGroupings")]
        [XmlArrayItem(typeof(ProductGrouping))]
        public virtual ProductGrouping[] ProductGroupingsSerialized
        {
            get
            {
                if (_productGroupings == null)
                    return null;

                return _productGroupings.ToArray();
            }
            set
            {
                if (value == null)
                {
                    _productGroupings = null;
                    return;
                }

                // The same relinking and rebuilding, applied to the product groupings.
                foreach (ProductGrouping productGrouping in value)
                    SetCircularReference(productGrouping);

                _productGroupings = new HashedSet<ProductGrouping>(value);
            }
        }
        #endregion


        /// <summary>
        /// Setzt die Referenz der Gruppierung auf dieses Produkt.
        /// </summary>
        /// <param name="grouping">die zu setzende Gruppierung</param>
        private void SetCircularReference(BaseGrouping grouping)
        {
            // All three entry types are passed here, so they share the BaseGrouping base and its
            // Product reference.
            grouping.Product = this;
        }

        /// <summary>
        /// Der vollqualifizierte Name der Klasse (eng. Namespace + Name)
        /// </summary>
        public virtual string FullClassName
        {
            // Uses the runtime type, so a Luftkollektor reports its own namespace and name.
            get { return this.GetType().FullName; }
        }

        /// <summary>
        /// Der Name der erbenden Klasse, also zum Beispiel Luftkollektor oder Solarkollektor
        /// </summary>
        public virtual string ProductType
        {
            // Luftkollektor overrides this with the name of its kind.
            get { return this.GetType().Name; }
        }


        /// <summary>
        /// Gibt die Eigenschaft als String zurück oder einen String.Empty falls Eigenschaft
        /// nicht implementiert ist oder null
        /// </summary>
        /// <param name="propertyName">Name der Eigenschaft</param>
        /// <returns>Als String repräsentierter Property-Wert oder String.Empty</returns>
        public virtual string GetPropertyValueAsString(string propertyName)
        {
            // GetProperty(string) looks on the runtime type for a public property with exactly
            // this case-sensitive name, so subclass properties such as Eta are found. An unknown
            // name returns an empty string.
            PropertyInfo propertyInfo = this.GetType().GetProperty(propertyName);
            if (propertyInfo == null) return string.Empty;
            object objValue = propertyInfo.GetValue(this, null);

            if (objValue == null) return string.Empty;
            // A set double? boxes as a plain double, so this branch catches both and formats them
            // with the invariant culture: 1.5 gives "1.5" even under a culture that writes "1,5".
            // Other values use their current-culture ToString.
            if (objValue is Nullable<double>) return ((double)objValue).ToString(CultureInfo.InvariantCulture);

            return objValue.ToString();
        }


        public virtual object GetPropertyValue(string propertyName)
        {
            PropertyInfo propertyInfo = this.GetType().GetProperty(propertyName);
            // Unlike the string variant, an unknown name gives null, which looks the same as a
            // property whose value is null.
            if(propertyInfo == null) return null;
            return propertyInfo.GetValue(this, null);
        }

        public virtual void SetPropertyValue(string propertyName, object value)
        {
            PropertyInfo propertyInfo = this.GetType().GetProperty(propertyName);
            // An unknown name is silently ignored. A known property without a setter, such as
            // ProductType, makes SetValue throw ArgumentException.
            if (propertyInfo == null) return;

            propertyInfo.SetValue(this, value, null);
        }

        /// <summary>
        /// Liefert den Namen der Company.
        /// </summary>
        public virtual string CompanyName
        {
            get
            {
                // Requires Company to be set: a null Company makes this throw
                // NullReferenceException.
                return this.Company.Name;
            }
        }


        public virtual Product CopyWithName(string nameOfCopy, bool userdefined)
        {
            Product copyOfMe = ObjectCloner.Clone(this);
            // The clone gets a new identity: a fresh Guid, the given name and the given
            // Userdefined flag.
            copyOfMe.ID = Guid.NewGuid();
            copyOfMe.Userdefined = userdefined;
            copyOfMe.Name = nameOfCopy;

            // The clone's set is replaced, so it holds what CopyWithProduct returns for each of
            // this product's entries, given the copy and the flag, rather than the cloned entries.
            copyOfMe.ExclusiveAvailability = new HashedSet<ExclusiveAvailableProducts>();
            foreach (var exclusiveProduct in ExclusiveAvailability)
                copyOfMe.ExclusiveAvailability.Add(exclusiveProduct.CopyWithProduct(copyOfMe, userdefined));

            copyOfMe.NonAvailability = new HashedSet<NotAvailableProducts>();
            foreach (var notAvailableProduct in NonAvailability)
                copyOfMe.NonAvailability.Add(notAvailableProduct.CopyWithProduct(copyOfMe, userdefined));

            copyOfMe.ProductGroupings = new HashedSet<ProductGrouping>();
            foreach (var grouping in ProductGroupings)
                copyOfMe.ProductGroupings.Add(grouping.CopyWithProduct(copyOfMe, userdefined));

            // Runs after all three sets are rebuilt, so the new entries get version 0 along with
            // the copy, which is then returned.
            return copyOfMe.ResetVersion();
        }

        /// <summary>
        /// Sets version 0 on this product and on every entry of all three sets. It returns this so
        /// calls can chain, as CopyWithName does.
        /// </summary>
        public virtual Product ResetVersion()
        {
            this.Version = 0;

            foreach (ExclusiveAvailableProducts exclusiveProduct in ExclusiveAvailability)
                exclusiveProduct.ResetVersion();

            foreach (NotAvailableProducts notAvailableProducts in NonAvailability)
                notAvailableProducts.ResetVersion();

            foreach (var grouping in ProductGroupings)
                grouping.ResetVersion();

            return this;
        }



        #region equals and hashcode

        public virtual bool Equals(Product other)
        {
            if (ReferenceEquals(null, other)) return false;
            if (ReferenceEquals(this, other)) return true;
            // Only scalar fields and Company are compared. The three sets are not, so products
            // that differ only in their groupings or availabilities are equal.
            return Equals(other.Company, this.Company) && Equals(other.Description, Description) && other.Discontinued.Equals(Discontinued) && other.HelpContextID == HelpContextID && other.ID.Equals(ID) && Equals(other.Name, Name) && Equals(other.PictureFilename, PictureFilename) && other.ReadyForSimulation.Equals(ReadyForSimulation) && other.UpdatedAt.Equals(UpdatedAt) && other.Userdefined.Equals(Userdefined) && other.Version == Version;
        }

        public override bool Equals(object obj)
        {
            if (ReferenceEquals(null, obj)) return false;
            if (ReferenceEquals(this, obj)) return true;
            // Accepts any Product, so subclass instances and proxies are compared by their fields
            // through this overload.
            if (!(obj is Product)) return false;
            return Equals((Product) obj);
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Folds in the same fields Equals compares, as result*397 XOR the field hash, with
                // null counting as 0. Example: with Company and Description null the result stays
                // 0. Discontinued true gives (0*397)^1 = 1, and HelpContextID 5 then gives 397^5 =
                // 392.
                int result = (this.Company != null ? this.Company.GetHashCode() : 0);
                result = (result*397) ^ (this.Description != null ? Description.GetHashCode() : 0);
                result = (result*397) ^ Discontinued.GetHashCode();
                result = (result*397) ^ HelpContextID;
                result = (result*397) ^ ID.GetHashCode();
                result = (result*397) ^ (this.Name != null ? Name.GetHashCode() : 0);
                result = (result*397) ^ (this.PictureFilename != null ? PictureFilename.GetHashCode() : 0);
                result = (result*397) ^ ReadyForSimulation.GetHashCode();
                result = (result*397) ^ UpdatedAt.GetHashCode();
                result = (result*397) ^ Userdefined.GetHashCode();
                result = (result*397) ^ Version;
                return result;
            }
        }
        #endregion
    }
}
