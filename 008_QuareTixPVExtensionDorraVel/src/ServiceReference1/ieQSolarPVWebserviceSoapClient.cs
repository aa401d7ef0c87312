// Client of the CRM web service (an ASMX service, SOAP 1.1) that MenueExtender calls. The service
// reference's generated code is not in the repo; this is written by hand from its callers: one
// operation, GetCostumer, posted as a SOAP 1.1 envelope over HttpWebRequest.
using System;
using System.Linq;
using System.Net;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace QuareTix.PV.Extension.DorraVel.ServiceReference1
{
    public class ieQSolarPVWebserviceSoapClient
    {
        /// <summary>The ASMX default namespace of the service's messages.</summary>
        public const string ServiceNamespace = "http://tempuri.org/";

        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";
        private static readonly XNamespace Ns = ServiceNamespace;

        private readonly Uri address;
        private readonly TimeSpan timeout;

        public ieQSolarPVWebserviceSoapClient(Binding binding, EndpointAddress remoteAddress)
        {
            address = remoteAddress.Uri;
            timeout = binding.SendTimeout;
        }

        /// <summary>The customer stored for the user name, or null when the service knows none.</summary>
        public Customer GetCostumer(string userName)
        {
            var request = (HttpWebRequest)WebRequest.Create(address);
            request.Method = "POST";
            request.ContentType = "text/xml; charset=utf-8";
            request.Headers.Add("SOAPAction", "\"" + ServiceNamespace + "GetCostumer\"");
            request.Timeout = (int)timeout.TotalMilliseconds;

            var envelope = new XElement(Soap + "Envelope",
                new XElement(Soap + "Body",
                    new XElement(Ns + "GetCostumer", new XElement(Ns + "userName", userName))));
            var body = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting));
            using (var stream = request.GetRequestStream())
            {
                stream.Write(body, 0, body.Length);
            }

            XDocument response;
            try
            {
                using (var webResponse = request.GetResponse())
                using (var stream = webResponse.GetResponseStream())
                {
                    response = XDocument.Load(stream);
                }
            }
            catch (WebException exception) when (exception.Response != null)
            {
                // A SOAP fault comes with HTTP 500: hand on its text.
                string fault;
                using (var stream = exception.Response.GetResponseStream())
                {
                    fault = XDocument.Load(stream).Descendants("faultstring").Select(f => f.Value).FirstOrDefault();
                }
                throw new FaultException(fault ?? exception.Message);
            }

            var result = response.Descendants(Ns + "GetCostumerResult").FirstOrDefault();
            if (result == null || (string)result.Attribute(Xsi + "nil") == "true")
            {
                return null;
            }

            var serializer = new XmlSerializer(typeof(Customer), new XmlRootAttribute("GetCostumerResult") { Namespace = ServiceNamespace });
            using (var reader = result.CreateReader())
            {
                return (Customer)serializer.Deserialize(reader);
            }
        }
    }

    /// <summary>A customer of the CRM as GetCostumer returns it.</summary>
    [XmlType(Namespace = ieQSolarPVWebserviceSoapClient.ServiceNamespace)]
    public class Customer
    {
        public string FirstName { get; set; }

        public string LastName { get; set; }

        public string RoadAndNumber { get; set; }

        public string Plz { get; set; }

        public string City { get; set; }

        public string EMail { get; set; }

        public string Telephone { get; set; }

        /// <summary>Location of the PV system as "zip city".</summary>
        public string PvLocation { get; set; }

        /// <summary>Key of the location in Raw-Data-Climate-CN.dat (its second column).</summary>
        public string PvLocationParam { get; set; }

        public string PVRoofAlignMent { get; set; }

        public string PvRoofAngle { get; set; }

        public string Message { get; set; }
    }
}
