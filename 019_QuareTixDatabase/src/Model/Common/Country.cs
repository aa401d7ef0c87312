using System;
using System.Runtime.InteropServices;

namespace QuareTix.Database.Model.Common
{
    /// <summary>
    /// A country for the availability filters (lookup table Common_Countries).
    /// </summary>
    [Serializable]
    [ComVisible(true)]
    public class Country
    {
        public virtual int ID { get; set; }
        public virtual string Name { get; set; }
        public virtual string IsoCode { get; set; }
        public virtual DateTime UpdatedAt { get; set; }
    }
}
