/*
 * Holds the cities of a country and the currently selected location. It offers lookup of all
 * cities or one city, a forced reload and a flag telling whether the selection changed.
 */
namespace QuareTix.MeteoSynModul
{


	using System.Collections.Generic;

	public interface ICitiesModel
	{
		List<Location> Cities { get; set; }

		List<Location> GetCitiesFor( string country );
        List<Location> GetCitiesFor(string country, bool force);

		void SetSelectedLocationHolder( string selectedLocation );

		Location SelectedLocationHolder { get; set; }

		bool SelectedLocationsIsChanged { get; set; }

		List<string> States { get; set; }

		void Refresh();
        Location GetCity(string country, string city);
    }
}
