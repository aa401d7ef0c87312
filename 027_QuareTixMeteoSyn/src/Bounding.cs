using System;
using PetaPoco;

namespace QuareTix.MeteoSyn
    {
    /// <summary>
    /// Bounds of a region in the compass directions, keyed by a two-letter code.
    /// </summary>
    public class Bounding
        {
        public Guid ID { get; set; }
        public double West { get; set; }
        public double East { get; set; }
        public double North { get; set; }
        public double South { get; set; }
        public string Iso2 { get; set; }
        }
    }
