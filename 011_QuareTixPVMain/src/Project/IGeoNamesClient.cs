/*
 * Declares a WCF web client for a postal code search: a GET request whose query string is filled
 * from the method arguments and whose JSON reply is deserialized into a GeoPostalCodeListResponse.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Web;

namespace QuareTix.PV.Main.Project
{
	[ServiceContract]
	public interface IGeoNamesClient
	{
		/// <summary>
		/// Each placeholder in the UriTemplate binds to the method parameter of the same name,
		/// maxRows included, so renaming a parameter breaks that binding.
		/// </summary>
		[OperationContract(Name="postalCodeSearchJSON")]
		[WebGet(RequestFormat=WebMessageFormat.Json, ResponseFormat=WebMessageFormat.Json, BodyStyle=WebMessageBodyStyle.WrappedRequest, UriTemplate="postalCodeSearchJSON?postalcode={postalCode}&postalcode_startsWith={postalCodeStartsWith}&placename={placeName}&placename_startsWith={placeNameStartsWith}&country={country}&countryBias={countryBias}&style={style}&maxRows={maxRows}&username=YOUR_GEONAMES_USERNAME")]
		GeoPostalCodeListResponse SearchPostalCodes(string postalCode, string postalCodeStartsWith, string placeName, string placeNameStartsWith, string country, string countryBias, GeoStyle style, int maxRows);
	}
}
