namespace QuareTix.MeteoSynModul
{


	using System.Collections.Generic;

	/// <summary>
	/// Method Object to hold the data for the Countries and Locations in combobox
	/// </summary>
	public interface ICountryModel
	{
		List<Country> AllCountries { get; set; }

		List<Country> CountriesWithWeatherFiles { get; set; }

		/// <summary>
		/// Looks up the bounding box for the country with the given two-letter code.
		/// </summary>
		Bounding GetBounding( string iso2 );

		Bounding GetBoundingForSelectedCountry();

		/// <summary>
		/// Converts between two-letter and three-letter country codes in both directions.
		/// </summary>
		string Iso2ToIso3( string iso2 );

		string Iso3ToIso2( string iso3 );

		void SetSelectedCountryHolder( string selectedCountry );

		Country SelectedCountryHolder { get; set; }

		bool SelectedLocationChanged { get; }

		Location SelectedLocationHolder { get; set; }
	}
}
