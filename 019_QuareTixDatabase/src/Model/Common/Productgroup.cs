/*
 * Holds a named product group together with the ProductGrouping rows that link products to it.
 */
using System;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using Iesi.Collections.Generic;

namespace QuareTix.Database.Model.Common
{
    /// <summary>
    /// A named group of products (lookup table Common_Productgroups).
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class Productgroup
    {
        public Productgroup()
        {
            // The set starts empty, so a grouping can be added to a new group without a null
            // check.
            ProductGroupings = new HashedSet<ProductGrouping>();
        }

        public virtual int ID { get; set; }
        public virtual string Name { get; set; }
        public virtual DateTime UpdatedAt { get; set; }

        [XmlIgnore]
        public virtual ISet<ProductGrouping> ProductGroupings { get; set; }
    }
}
