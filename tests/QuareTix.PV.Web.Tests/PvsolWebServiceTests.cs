/*
 * Starts the web service's host as a separate process on a free loopback port, once for the test
 * class, and sends SOAP 1.1 requests to its CalculatePvSystem operation. HostFixture picks the
 * port, launches the host (through mono when the tests run on Mono), waits for the host's first
 * output line and shares one HttpClient. Call builds the request envelope with the module count
 * inserted as raw text. The tests check that the operation is described and which kind of SOAP
 * fault each input leads to.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using Xunit;

namespace QuareTix.PV.Web.Tests
{
    /// <summary>Starts the service's host on a free loopback port for the tests of this class.</summary>
    public sealed class HostFixture : IDisposable
    {
        private readonly Process host;

        public HostFixture()
        {
            // The host exe's path comes from an assembly metadata attribute with the key HostExe;
            // First throws when the attribute is missing.
            string exe = typeof(HostFixture).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>().First(a => a.Key == "HostExe").Value;
            // Binding to port 0 lets the system pick a free port. The listener is stopped again so
            // that the host can bind that port itself.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();

            // The Mono.Runtime type exists only on Mono. There the exe is run by the mono
            // launcher, with the exe's path quoted ahead of the port.
            bool onMono = Type.GetType("Mono.Runtime") != null;
            host = Process.Start(new ProcessStartInfo(onMono ? "mono" : exe, (onMono ? "\"" + exe + "\" " : "") + port)
            {
                UseShellExecute = false,
                RedirectStandardOutput = true
            });
            // The host writes its first line once it listens.
            string line = host.StandardOutput.ReadLine();
            // ReadLine returns null if the host ended before writing anything; the assertion then
            // fails and includes the line it read.
            Assert.True(line != null && line.StartsWith("Listening"), "host did not start: " + line);
            Url = "http://127.0.0.1:" + port + "/Web/PvsolWebService.asmx";
            // One client serves every test of the class and is disposed together with the fixture.
            Client = new HttpClient { Timeout = TimeSpan.FromSeconds(60) };
        }

        public string Url { get; }

        public HttpClient Client { get; }

        public void Dispose()
        {
            Client.Dispose();
            // The process is killed only if it is still running, because Kill on an exited process
            // throws.
            if (!host.HasExited)
            {
                host.Kill();
            }
            host.Dispose();
        }
    }

    /// <summary>
    /// xUnit creates one HostFixture for all tests of this class and passes it to each test
    /// instance.
    /// </summary>
    public class PvsolWebServiceTests : IClassFixture<HostFixture>
    {
        private const string Ns = "http://www.solar-vendor.example";
        private readonly HostFixture fixture;

        public PvsolWebServiceTests(HostFixture fixture)
        {
            this.fixture = fixture;
        }

        private Task<HttpResponseMessage> Call(string numberOfPvModules)
        {
            // numberOfPvModules goes into the XML unescaped, so a test can send text that is not a
            // number; all other inputs are fixed.
            string envelope = "<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>"
                + "<CalculatePvSystem xmlns=\"" + Ns + "\"><pvsolWsInput>"
                + "<Meteo>Frankfurt</Meteo><NumberOfPvModules>" + numberOfPvModules + "</NumberOfPvModules>"
                + "<PvAreaOutput>0.15</PvAreaOutput><PvModulesAzimut>180</PvModulesAzimut><PvModulesInclination>30</PvModulesInclination>"
                + "</pvsolWsInput></CalculatePvSystem></soap:Body></soap:Envelope>";
            var request = new HttpRequestMessage(HttpMethod.Post, fixture.Url)
            {
                Content = new StringContent(envelope, Encoding.UTF8, "text/xml")
            };
            // The SOAPAction header is quoted and must equal the action that the WSDL names for
            // the operation.
            request.Headers.Add("SOAPAction", "\"" + Ns + "/CalculatePvSystem\"");
            return fixture.Client.SendAsync(request);
        }

        [Fact]
        public async Task CalculatePvSystem_IsDescribedAndRunsTheControllerUpToTheHiddenWeatherFileName()
        {
            // Appending ?wsdl asks the ASMX endpoint for its service description.
            string wsdl = await fixture.Client.GetStringAsync(fixture.Url + "?wsdl");
            Assert.Contains("soapAction=\"" + Ns + "/CalculatePvSystem\"", wsdl);

            HttpResponseMessage response = await Call("10");
            string body = await response.Content.ReadAsStringAsync();

            // The request reaches the controller, which copies the plant and reads the meteo list;
            // the default weather file's name comes from the absent string table (a placeholder),
            // so reading the weather file fails there and the service answers with a server fault.
            Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode);
            // soap:Server marks a fault raised while the request was processed; the stack frames
            // in the body show how far the call got.
            Assert.Contains("<faultcode>soap:Server</faultcode>", body);
            Assert.Contains("FileNotFoundException", body);
            Assert.Contains("WbvFileReader.GetFileContent", body);
            Assert.Contains("WebPvsolCalculationController.SetInputFiles", body);
        }

        [Fact]
        public async Task CalculatePvSystem_RejectsAModuleCountThatIsNoNumber()
        {
            // The module count is sent as the word "ten", which cannot be read as a number.
            HttpResponseMessage response = await Call("ten");
            string body = await response.Content.ReadAsStringAsync();

            Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode);
            // soap:Client marks a fault in the request itself. Because the controller is absent
            // from the body, the input failed before any calculation began.
            Assert.Contains("<faultcode>soap:Client</faultcode>", body);
            Assert.DoesNotContain("WebPvsolCalculationController", body);
        }
    }
}
