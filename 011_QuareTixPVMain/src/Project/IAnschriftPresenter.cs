/*
 * Declares an address presenter that holds the address data and the country list. It formats
 * address text for a country, returns translated countries, and looks up state and city from a
 * postal code through out parameters.
 */
using QuareTix.PV.Contracts;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Project
{
	public interface IAnschriftPresenter
	{
		Adresse Data
		{
			get;
			set;
		}

		List<ICountry> Countries
		{
			get;
		}

		string WriteAddressText(Adresse adresseToFormat, string countryName, string countryCode);

		List<ICountry> GetTranslatedCountries();

		void Zipcodesearch(string zip, string isoCode2, string isoCode, out string state, out string city);
	}
}
