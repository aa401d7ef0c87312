/*
 * Holds the state of a quick country and location pick: two Guid-keyed name maps, four settable
 * commands and the chosen country and location ids, with no logic linking them.
 */
namespace QuareTix.PV.ViewModels
{
    using System;
    using System.Collections.Generic;
    using System.Windows.Input;

    public class MeteoFastSelectionViewModel
    {
        public Dictionary<Guid, string> Countries;
        public Dictionary<Guid, string> Locations;

        /// <summary>
        /// Both maps start empty rather than null, so entries can be added at once; as public
        /// fields they can still be replaced.
        /// </summary>
        public MeteoFastSelectionViewModel()
        {
            this.Countries = new Dictionary<Guid, string>();
            this.Locations = new Dictionary<Guid, string>();
        }

        public ICommand OnCountryChanged { get; set; }

        public ICommand OnLocationChanged { get; set; }

        public ICommand OnShowExtendedSelection { get; set; }

        public ICommand OnRefreshView { get; set; }

        public Guid SelectedCountryId { get; set; }

        public Guid SelectedLoactionId { get; set; }
    }
}
