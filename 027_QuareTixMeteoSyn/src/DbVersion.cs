/*
 * Holds one database version entry with the date it was applied and a description, as settable
 * properties.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSyn
    {
    public class DbVersion
        {
        public Guid ID { get; set; }
        public string Version { get; set; }
        public DateTime DateApplied { get; set; }
        public string Description { get; set; }
        }
    }
