/*
 * Exposes the context's entity sets for Company, Product, ProductTyp, PV_CellTyp and PV_Version
 * rows, plus one Add helper per set that queues a new entity for insertion at the next
 * SaveChanges. Each set is created on first access and kept in a private field, so later reads
 * return the same set. A private table maps product-type IDs, as strings, to the product subclass
 * stored under each ID.
 */
using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB.Version20
{
    /// <summary>
    /// There are no comments for PVEntities in the schema.
    /// </summary>
    public partial class PVEntities : ObjectContext, QuareTix.PV.Contracts.IQueryableContext
    {
        /// <summary>
        /// Backing fields stay null until the matching property is first read; after that they hold
        /// the set that every later read returns.
        /// </summary>
        private ObjectSet<Company> _companies;
        private ObjectSet<Product> _products;
        private ObjectSet<ProductTyp> _productTypes;
        private ObjectSet<PV_CellTyp> _pvCellTypes;
        private ObjectSet<PV_Version> _pvVersion;

        /// <summary>
        /// Created lazily through base.CreateObjectSet, which skips the public CreateObjectSet
        /// defined alongside this class.
        /// </summary>
        public ObjectSet<Company> Companies
        {
            get
            {
                if (_companies == null)
                {
                    _companies = base.CreateObjectSet<Company>();
                }
                return _companies;
            }
        }

        public ObjectSet<Product> Products
        {
            get
            {
                if (_products == null)
                {
                    _products = base.CreateObjectSet<Product>();
                }
                return _products;
            }
        }

        public ObjectSet<ProductTyp> ProductTypes
        {
            get
            {
                if (_productTypes == null)
                {
                    _productTypes = base.CreateObjectSet<ProductTyp>();
                }
                return _productTypes;
            }
        }

        public ObjectSet<PV_CellTyp> PV_CellTypes
        {
            get
            {
                if (_pvCellTypes == null)
                {
                    _pvCellTypes = base.CreateObjectSet<PV_CellTyp>();
                }
                return _pvCellTypes;
            }
        }

        public ObjectSet<PV_Version> PV_Version
        {
            get
            {
                if (_pvVersion == null)
                {
                    _pvVersion = base.CreateObjectSet<PV_Version>();
                }
                return _pvVersion;
            }
        }

        /// <summary>
        /// AddObject only marks the entity as added; nothing reaches the database until SaveChanges
        /// is called on this context.
        /// </summary>
        public void AddToCompanies(Company company)
        {
            this.Companies.AddObject(company);
        }

        public void AddToProducts(Product product)
        {
            this.Products.AddObject(product);
        }

        public void AddToProductTypes(ProductTyp productTyp)
        {
            this.ProductTypes.AddObject(productTyp);
        }

        public void AddToPV_CellTypes(PV_CellTyp pV_CellTyp)
        {
            this.PV_CellTypes.AddObject(pV_CellTyp);
        }

        public void AddToPV_Version(PV_Version pV_Version)
        {
            this.PV_Version.AddObject(pV_Version);
        }

        /// <summary>
        /// Keys are the DBProductTypeInfo IDs turned into strings, for example PvModuleId maps to
        /// PV_Module. The collection initializer calls Add, so two entries with the same ID would
        /// throw when the dictionary is built.
        /// </summary>
        private Dictionary<string, System.Type> FillTypDictionary()
        {
            return new Dictionary<string, Type>
            {
                { QuareTix.PV.Contracts.DBProductTypeInfo.PvModuleId.ToString(), typeof(PV_Module) },
                { QuareTix.PV.Contracts.DBProductTypeInfo.InvGridConId.ToString(), typeof(PV_InvGridConn)},
            };
        }
    }
}
