/*
 * Carries settings for a database-backed product presenter on top of the base configuration:
 * repository, view loader, country, product type and certification filter.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.DB
{
    public class DBProductPresenterConfiguration:DbPresenterConfiguration
    {
        public IProductRepository IProductRepository { get; set; }
        public int CountryId { get; set; }
        public IDbViewLoader IdbViewLoader { get; set; }
        public bool OnlyCecCertifiedProducts { get; set; }
        public Guid ProductTypeId { get; set; }

        /// <summary>
        /// This is a public field, not a property; the constructor starts it empty so callers can
        /// add to it without a null check.
        /// </summary>
        public List<Guid> NotToDeleteProductList;

        public DBProductPresenterConfiguration()
            : base()
        {
            this.NotToDeleteProductList = new List<Guid>();

        }
    }
}
