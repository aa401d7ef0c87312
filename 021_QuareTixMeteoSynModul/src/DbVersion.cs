/*
 * Data holder with an ID, a version string, a description and an applied time, all as virtual
 * properties.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public class DbVersion
    {
        public virtual DateTime DateApplied { get; set; }
        public virtual string Description { get; set; }
        public virtual Guid ID { get; set; }
        public virtual string Version { get; set; }
    }
}
