/*
 * Fills in, formats and completes a postal address. The presenter holds an Adresse in Data and
 * loads the per-country address templates when it is constructed. WriteAddressText substitutes
 * address fields into the template for a country code. Zipcodesearch looks up a postal code with
 * the GeoNames service behind a progress view and fills in the place and region of the first
 * match.
 */
namespace QuareTix.PV.Main.Project;

using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using Infragistics.Win.UltraWinTree;
using AutoMapper;
using QuareTix.Common;
using Contracts;
using Main.Properties;

public class AnschriftPresenter : IAnschriftPresenter
{
    #region Private Variables
    private readonly AdressFormate afs;
    private readonly CountriesPresenter Countries_Presenter;
    private Adresse anschrift; 
    #endregion

    /// <summary>
    /// Constructor
    /// </summary>
    public AnschriftPresenter(Adresse adresse)
    {
        Data = adresse;
        Countries_Presenter = new CountriesPresenter();
        afs = new AdressFormate();
        // Load is called on afs through the property, so it must come after afs is assigned.
        AdressFormatListe.Load();
    }

    public AdressFormate AdressFormatListe
    {
        get { return afs; }
    }

    public List<QuareTix.PV.Contracts.ICountry> Countries
    {
        get
        {
            return this.Countries_Presenter.Countries;
        }
    }

    public Adresse Data
    {
        get { return this.anschrift; }
        set { this.anschrift = value; }
    }

    public string GetAdressFormat(string countryCode)
    {
        return AdressFormatListe[countryCode];
    }

    public List<QuareTix.PV.Contracts.ICountry> GetTranslatedCountries()
    {
        return Countries_Presenter.GetTranslatedCountries();
    }

    /// <summary>
    /// Both region placeholders receive State. Example: a template "{%PostCode%} {%CityName%}"
    /// becomes the ZIP code and the city joined by a space. At the end, each newline followed by a
    /// carriage return collapses into a single newline.
    /// </summary>
    public string WriteAddressText(Adresse adresse, string countryName, string countryCode)
    {
        string erg = (GetAdressFormat(countryCode)).Replace("{%StreetLine%}", adresse.RoadAndNumber.Value);
        erg = erg.Replace("{%CityName%}", adresse.City.Value);
        erg = erg.Replace("{%PostaleAdministrativeRegion%}", adresse.State.Value);
        erg = erg.Replace("{%AdministrativeRegion%}", adresse.State.Value);
        erg = erg.Replace("{%CountryName%}", countryName);
        erg = erg.Replace("{%PostCode%}", adresse.ZIPCode.Value);
        erg = erg.Replace("\n\r", "\n");

        return erg;
    }

    /// <summary>
    /// Both out values start empty and stay empty when the search fails or finds nothing; only the
    /// first postal code entry is used.
    /// </summary>
    public void Zipcodesearch(string zip, string isoCode2, string isoCode, out string state, out string city)
    {
        state = string.Empty;
        city = string.Empty;

        var request = new GeoPostalCodeSearchCriteria()
        {
            PostalCode = zip,
            Country = isoCode2
        };

        GeoPostalCodeListResponse response = null;
        try
        {
            response = this.BackgroundSearchPostalCode(GeoNameSearchFunction, request, Resources.RS_Abfrage_bei_GeoNames)
                as GeoPostalCodeListResponse;
        }
        catch (Exception ex)
        {
            // Errors whose type is in the System.ServiceModel namespace get the
            // internet-connection hint, and all other errors are dropped. Either way response
            // stays null, so the no-result message below is shown as well.
            if (ex.GetType().Namespace == typeof(System.ServiceModel.EndpointNotFoundException).Namespace)
            {
                MessageBox.Show(Resources.RS_InternetPruefen);
            }
        }
            
        if (response != null && response.PostalCodes != null 
            && response.PostalCodes.Count > 0 && !zip.IsEmpty())
        {
            city = response.PostalCodes[0].PlaceName;

            if (!string.IsNullOrEmpty(isoCode))
            {
                // If the country's template mentions AdministrativeRegion (a substring that also
                // matches PostaleAdministrativeRegion), the region code is used; otherwise the
                // region name is used.
                state = GetAdressFormat(isoCode).Contains("AdministrativeRegion")
                ? response.PostalCodes[0].AdminCode1
                : response.PostalCodes[0].AdminName1;
            }
        }
        else
        {
            MessageBox.Show(Resources.RS_KeinErgebnisBeiPLZSuche);
        }
    }

    private object GeoNameSearchFunction(object o)
    {
        var Input = o as GeoPostalCodeSearchCriteria;
        return new GeoNamesClient().SearchPostalCodes(Input);
    }

    #region BackgroundSearchPostalCode
    /// <summary>
    /// Runs process on input under a ProgressView titled sCaption. It returns whatever the
    /// presenter's Output holds right after Activate returns.
    /// </summary>
    private object BackgroundSearchPostalCode(BackgroundProcess process, object input,string sCaption)
    {
        ProgressView view;
        ProgressPresenter progPresentert;
        view = new ProgressView(sCaption);
        progPresentert = new ProgressPresenter(view)
        {
            BackgroundProcess = process,
            Input = input
        };
        progPresentert.Activate();
        return progPresentert.Output;
    }
    #endregion  
}
