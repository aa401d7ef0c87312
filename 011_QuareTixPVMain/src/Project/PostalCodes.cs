/*
 * Holds one entry of the postal-code search reply, with JsonProperty attributes mapping the
 * service's field names onto these properties during deserialization.
 */
using Newtonsoft.Json;

namespace QuareTix.PV.Main.Project {
	public class PostalCodes {
		[JsonProperty( PropertyName = "countryCode" )]
		public string CountryCode { get; set; }
		[JsonProperty( PropertyName = "lat" )]
		public double Lat { get; set; }
		[JsonProperty( PropertyName = "placeName" )]
		public string Location { get; set; }
		/// <summary>
		/// The service calls longitude lng; the three admin fields are filled but not read by
		/// PVLocation.
		/// </summary>
		[JsonProperty( PropertyName = "lng" )]
		public double Lon { get; set; }
		[JsonProperty( PropertyName = "postalCode" )]
		public string ZipCode { get; set; }
		[JsonProperty( PropertyName = "adminCode1" )]
		public string adminCode1 { get; set; }
		[JsonProperty( PropertyName = "adminName2" )]
		public string adminName2 { get; set; }
		[JsonProperty( PropertyName = "adminName3" )]
		public string adminName3 { get; set; }
	}
}
