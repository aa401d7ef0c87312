/*
 * Holds country and state lookups, each keyed by Guid, for editing tariff data.
 */
using System;
using System.Collections.Generic;


namespace QuareTix.PV.ViewModels
{
    public class DbBasicTarifEditViewModel
    {
        public Dictionary<Guid, string> CountryDict { get; set; }
        public Dictionary<Guid, string> StateDict { get; set; }
        /// <summary>
        /// Both dictionaries start empty rather than null, so callers can add entries straight
        /// away.
        /// </summary>
        public DbBasicTarifEditViewModel()
        {
            CountryDict = new Dictionary<Guid, string>();
            StateDict = new Dictionary<Guid, string>();
        }
    }
}
