/*
 * Looks up a place for a country and postal code through the postalCodeSearchJSON service and maps
 * the first JSON hit into a GeoLocation. A network failure shows a message box and returns null,
 * while a reply with no match throws.
 */
using QuareTix.PV.Main.Meteo;
using System;
using System.Net;
using System.Windows.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.Common;
using Newtonsoft.Json;
using Ionic.Zip;

namespace QuareTix.PV.Main.Project {
	public class GeoServices {

		private class locationsClass {
			public PostalCodes[] postalCodes { get; set; }

			public GeoLocation Location {
				get {
					// Only the first result is used, matching maxRows=1 in the request. A reply
					// without a postalCodes array yields null.
					return postalCodes != null && postalCodes.Length > 0 ? new PVLocation(postalCodes[0]) : null;
				}
			}
		}

		public Uri GetPostalCodeSearchUri(string country, string plz) {
			return new Uri(GeoNamesClient.ServiceUri, $"postalCodeSearchJSON?postalcode={plz}&maxRows=1&country={country}&username=quaretix&orderby=alphanumeric");
		}

		public GeoLocation SearchLocationFor(string country, string plz) {

			WebClient client = new WebClient();
			string rlt;
			try {
				rlt = client.DownloadString(GetPostalCodeSearchUri(country, plz));
				

			}
			catch (System.Net.WebException) {
				// Only WebException is handled here; any other download or parsing error reaches
				// the caller.
				MessageBox.Show(Resources.RS_KeinInternetVorhandenKeinNEC);
				return null;
			}
			finally {
				client.Dispose();
			}

			locationsClass l = JsonConvert.DeserializeObject<locationsClass>(rlt);
			// An empty result throws a bare Exception, so callers can tell a missing match apart
			// from the null returned when offline.
			if (l.Location == null) {
				throw new Exception();
			}
			return l.Location;
		}
	}

	public class GeoLocation {
		public string Country { get; set; }
		public double Lat { get; set; }
		public double Lon { get; set; }
		public string Name { get; set; }
		public string PCode { get; set; }
	}
}

class PVLocation : QuareTix.PV.Main.Project.GeoLocation {
	/// <summary>
	/// Copies the deserialized fields one to one, so Name carries placeName and PCode carries the
	/// postal code.
	/// </summary>
	public PVLocation(QuareTix.PV.Main.Project.PostalCodes pc) {
		Name = pc.Location;
		Country = pc.CountryCode;
		Lat = pc.Lat;
		Lon = pc.Lon;
		PCode = pc.ZipCode;
	}
}
