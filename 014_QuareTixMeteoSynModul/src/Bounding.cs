/*
 * Holds four edge values (West, East, North and South), plus an ID and an Iso2 string, all as
 * virtual properties.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public class Bounding
    {
        public virtual Guid ID { get; set; }
        public virtual double West { get; set; }
        public virtual double East { get; set; }
        public virtual double North { get; set; }
        public virtual double South { get; set; }
        public virtual string Iso2 { get; set; }
    }
}
