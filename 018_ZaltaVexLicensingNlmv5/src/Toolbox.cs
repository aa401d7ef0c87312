// Helpers of the network licence client that were missing from this part: communication errors,
// endpoint addresses and bindings, IP address order, thread priority. Written from their calls here.
using System;
using System.Collections;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5
{
	public enum NlmEndpointType { Monitor, Discovery }

	public static class Toolbox {
		[ThreadStatic]
		private static SecureLicenseContext currentContext;

		public static bool IsCommunicationException(Exception exception) {
			return exception is CommunicationException || exception is TimeoutException || exception is WebException
				|| exception is SocketException || exception is ObjectDisposedException;
		}

		/// <summary>Address of a licence server's endpoint on the given host and port.</summary>
		public static Uri MakeEndpointUri(string host, int port, NlmEndpointType type) {
			string scheme = type == NlmEndpointType.Monitor ? Uri.UriSchemeNetTcp : Uri.UriSchemeHttp;
			return new UriBuilder(scheme, host, port, "ZaltaVex/Nlm5/" + type).Uri;
		}

		public static Binding ResolveBinding(Uri address) {
			if (address.Scheme == Uri.UriSchemeNetTcp)
				return new NetTcpBinding(SecurityMode.None) { SendTimeout = TimeSpan.FromSeconds(10), OpenTimeout = TimeSpan.FromSeconds(10) };
			return new BasicHttpBinding(BasicHttpSecurityMode.None) { SendTimeout = TimeSpan.FromSeconds(3), OpenTimeout = TimeSpan.FromSeconds(3) };
		}

		public static int CompareIPAddresses(IPAddress x, IPAddress y) {
			if (ReferenceEquals(x, y))
				return 0;
			if (x == null)
				return -1;
			if (y == null)
				return 1;
			byte[] a = x.GetAddressBytes(), b = y.GetAddressBytes();
			if (a.Length != b.Length)
				return a.Length.CompareTo(b.Length);
			for (int i = 0; i < a.Length; i++)
				if (a[i] != b[i])
					return a[i].CompareTo(b[i]);
			return 0;
		}

		public static SecureLicenseContext GetCurrentContext() {
			return currentContext;
		}

		public static object GetEnvironmentVariable(Hashtable snapshot, string name) {
			return snapshot == null ? null : snapshot[name];
		}

		[ThreadStatic]
		private static int threadLevel;

		/// <summary>The calling thread's scheduling level (as last set here) and its thread priority.</summary>
		public static void GetThreadPriority(out int seed, out int priority) {
			seed = threadLevel;
			priority = (int)Thread.CurrentThread.Priority;
		}

		public static void SetThreadPriority(int level, int priority) {
			threadLevel = level;
			Thread.CurrentThread.Priority = (ThreadPriority)priority;
		}

		public static int Min(int a, int b) {
			return Math.Min(a, b);
		}
	}
}
