/*
 * Checks the network licence client against a loopback port where nothing listens: connecting
 * through the monitor must be canceled, leave no licence held and record a ServerConnect failure
 * that contains a ConnectFailed error. Discovery on such a port must end and find no server.
 * FreeLoopbackPort binds a TcpListener to port 0 so the system picks an unused port, then stops
 * the listener, which releases that port before the test uses it.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Xunit;
using ZaltaVex.Licensing.Nlm.v5;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5.Tests {
	public class NetworkLicenseClientMonitorTests {
		private static int FreeLoopbackPort() {
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return port;
		}

		[Fact]
		public void WithoutAReachableServerTheLicenceIsRefused() {
			int port = FreeLoopbackPort();
			var limit = new NetworkLicenseClientLimit("pool", new NetworkLicenseCertificate(), port, false) {
				LastSuccessfulAddress = Toolbox.MakeEndpointUri(NetworkLicenseClient.DefaultHostName, port, NlmEndpointType.Monitor)
			};
			var context = new SecureLicenseContext(typeof(NetworkLicenseClientMonitorTests));
			// Failures keeps entries from earlier runs, so the count is taken first and the check
			// skips past those to the failure this connect adds.
			int failuresBefore = SecureLicenseManager.Failures.Count;

			ValidationResult result = limit.GetMonitor(context).Connect(context);

			Assert.Equal(ValidationResult.Canceled, result);
			Assert.False(limit.GetMonitor(context).HasLicense);
			var failure = SecureLicenseManager.Failures.Skip(failuresBefore).First();
			Assert.Equal("ServerConnect", failure.ErrorId);
			Assert.Contains(failure.Errors, error => error.ErrorId == "ConnectFailed");
		}
	
		[Fact]
		public void DiscoveryEndsWithoutFindingAServer() {
			using (var discoverer = new NetworkLicenseDiscoverer(FreeLoopbackPort())) {
				discoverer.Discover(1500);
				// WaitOne returns false if discovery has not signalled its end within 20 s, which
				// fails the test instead of letting it hang.
				Assert.True(discoverer.GetWaitHandle().WaitOne(20000));
				Assert.Empty(discoverer.Servers);
			}
		}
	}
}
