/*
 * Data class with an ID, an Iso2 code, name, latitude, longitude, altitude and time zone, all as
 * virtual properties.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class _City : _ICity
    {
        public virtual Guid ID { get; set; }
        public virtual string Iso2 { get; set; }
        public virtual double Alt { get; set; }
        public virtual double TZone { get; set; }
        public virtual string Name { get; set; }
        public virtual double Lat { get; set; }
        public virtual double Lon { get; set; }

        /// <summary>
        /// Returns Name, which may be null.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
