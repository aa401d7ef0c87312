/*
 * Manufacturer entity with an ID, a version counter, descriptive texts, a user-defined flag and a
 * list of its products. AddProduct links a product to its company by setting the product's Company
 * reference and adding it to the list. That list is left out of both XML serialization and
 * equality. CopyWithName derives a new company with a fresh ID and version 0.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using QuareTix.Database.Helper;

namespace QuareTix.Database.Model.Common
{
    [Serializable]
    [ComVisible(true)]
    public class Company : IEquatable<Company>
    {
        #region Members
        /// <summary>
        /// Name that IsStandard looks for, using an exact, case-sensitive comparison.
        /// </summary>
        private const String CompanyNameGardazoProducts = "Standard";
        private Guid _id;
        private int _version;
        private String _name;
        private String _description;
        private DateTime _updatedAt;
        private bool _userdefined;
        private String _kurzbezeichnung;
        private String _webseite;
        private IList<Product> _products;
        #endregion
        
        /// <summary>
        /// Each new instance starts with an empty list so AddProduct works without setup. The
        /// setter can still replace the list, even with null.
        /// </summary>
        public Company()
        {
            _products = new List<Product>();
        }

        #region Properties

        public virtual Guid ID
        {
            get { return _id; }
            set { _id = value;}
        }

        public virtual int Version
        {
            get { return _version;}
            set { _version = value;}
        }

        public virtual String Name
        {
            get { return _name;}
            set { _name = value;}
        }

        public virtual String Description
        {
            get { return _description;}
            set { _description = value;}
        }

        public virtual DateTime UpdatedAt
        {
            get { return _updatedAt;}
            set { _updatedAt = value;}
        }

        public virtual bool Userdefined
        {
            get { return _userdefined;}
            set { _userdefined = value;}
        }

        public virtual String Kurzbezeichnung
        {
            get { return _kurzbezeichnung; }
            set { _kurzbezeichnung = value; }
        }
        
        public virtual String Webseite
        {
            get { return _webseite; }
            set { _webseite = value; }
        }
        
        /// <summary>
        /// Excluded from XML, so a serialized company carries no products.
        /// </summary>
        [XmlIgnore]
        public virtual IList<Product> Products
        {
            get{ return _products;}
            set{ _products = value;}
        }
        #endregion

        /// <summary>
        /// Reports the runtime type, so a derived instance gives the derived class's full name.
        /// </summary>
        public virtual String FullClassName
        {
            get { return GetType().FullName;}
        }
        
        /// <summary>
        /// A null Name yields false. Otherwise the result is true only for an exact match with
        /// "Standard".
        /// </summary>
        public virtual bool IsStandard
        {
            get 
            {
                if( Name == null )
                {
                    return false;
                }
                return Name == CompanyNameGardazoProducts;
            }
        }

        public virtual String ID_ToString()
        {
            return ID.ToString();
        }
        
        /// <summary>
        /// The product already points to this company by the time it joins the list. A null product
        /// throws before anything changes, and adding the same product twice lists it twice.
        /// </summary>
        public virtual void AddProduct(Product product)
        {
            product.Company = this;
            Products.Add( product );
        }

        #region Implementation of IEquatable<Company>

        /// <summary>
        /// Compares every scalar field, including Version and UpdatedAt, but not Products.
        /// Companies with different product lists can therefore be equal, while a version
        /// difference alone makes them unequal.
        /// </summary>
        public virtual bool Equals(Company other)
        {
            if( ReferenceEquals( null, other ) )
                return false;
            if( ReferenceEquals( this, other ) )
                return true;
            return Equals( other.Description, Description ) 
                && other.ID.Equals( ID ) 
                && Equals( other.Kurzbezeichnung, Kurzbezeichnung ) 
                && Equals( other.Name, Name ) 
                && other.UpdatedAt.Equals( UpdatedAt )
                && other.Userdefined.Equals( Userdefined ) 
                && other.Version == Version 
                && Equals( other.Webseite, Webseite );
        }

        public override bool Equals(object obj)
        {
            if( ReferenceEquals( null, obj ) )
                return false;
            if( ReferenceEquals( this, obj ) )
                return true;
            // Only the exact Company type passes, so derived instances never equal a Company.
            if( obj.GetType() != typeof(Company) )
                return false;
            return Equals( (Company) obj );
        }

        public override int GetHashCode()
        {
            // Hashes the same fields that Equals compares and in the same order, with Version
            // XOR-ed in directly as an int.
            int result = (Description != null ? Description.GetHashCode() : 0);
            result = (result * 397) ^ ID.GetHashCode();
            result = (result * 397) ^ (Kurzbezeichnung != null ? Kurzbezeichnung.GetHashCode() : 0);
            result = (result * 397) ^ (Name != null ? Name.GetHashCode() : 0);
            result = (result * 397) ^ UpdatedAt.GetHashCode();
            result = (result * 397) ^ Userdefined.GetHashCode();
            result = (result * 397) ^ Version;
            result = (result * 397) ^ (Webseite != null ? Webseite.GetHashCode() : 0);
            return result;
        }
        #endregion

        ///<summary>
        /// Erzeugt die komplette Kopie dieses Herstellers mit neuer ID.
        /// Die Version, der Name und der Verwendbarkeitstatus werden neu gesetzt.
        ///</summary>
        public virtual Company CopyWithName(String nameOfCopy, bool userdefined)
        {
            // After cloning through ObjectCloner, it overwrites ID with a new Guid and sets the
            // flag and the name. The fresh ID means the copy never equals the original.
            Company copy = ObjectCloner.Clone( this );
            copy.ID = Guid.NewGuid();
            copy.Userdefined = userdefined;
            copy.Name = nameOfCopy;
            return copy.ResetVersion();
        }

        /// <summary>
        /// Setzt die Version der Firma zurück, um z. B. die Firma neu in einem Repository zu speichern.
        /// </summary>
        public virtual Company ResetVersion()
        {
            // Returns this same instance, not a copy, so the call can end a chain as in
            // CopyWithName.
            Version = 0;
            return this;
        }

    }
}
