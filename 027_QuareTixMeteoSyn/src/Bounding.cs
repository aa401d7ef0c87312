using System;
using PetaPoco;

namespace QuareTix.MeteoSyn
    {
    /// <summary>
    /// Bounds of a region in the compass directions, keyed by a two-letter code, or of a radiation
    /// period in years.
    /// </summary>
    public class Bounding
        {
        public Guid ID { get; set; }
        public double West { get; set; }
        public double East { get; set; }
        public double North { get; set; }
        public double South { get; set; }
        public string Iso2 { get; set; }
        /// <summary>First and last year of a radiation period (tblGstart gstart, gend), as BoundingsQuery selects them.</summary>
        public int Gmin { get; set; }
        public int Gmax { get; set; }
        }
    }
