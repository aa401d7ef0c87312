using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Common
{
    /// <summary>
    /// Assigns a product to a product group (table Common_ProductGroupings).
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class ProductGrouping : BaseGrouping
    {
        public virtual Productgroup Productgroup { get; set; }

        public virtual ProductGrouping CopyWithProduct(Product product, bool userdefined)
        {
            return (ProductGrouping)CreateCopy(product, userdefined);
        }
    }

    /// <summary>
    /// Makes a product available only in the given country (table Common_ExclusiveAvailableProducts).
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class ExclusiveAvailableProducts : BaseGrouping
    {
        public virtual Country Country { get; set; }

        public virtual ExclusiveAvailableProducts CopyWithProduct(Product product, bool userdefined)
        {
            return (ExclusiveAvailableProducts)CreateCopy(product, userdefined);
        }
    }

    /// <summary>
    /// Marks a product as not available in the given country (table Common_NotAvailableProducts).
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class NotAvailableProducts : BaseGrouping
    {
        public virtual Country Country { get; set; }

        public virtual NotAvailableProducts CopyWithProduct(Product product, bool userdefined)
        {
            return (NotAvailableProducts)CreateCopy(product, userdefined);
        }
    }
}
