using System;
using System.Collections.Generic;
using System.Security;
using System.ServiceModel;
using System.ComponentModel;
using System.Threading;
using ZaltaVex.Licensing.v5;
using System.Runtime.InteropServices;

namespace ZaltaVex.Licensing.Nlm.v5
{
	/// <summary>
	/// Searches for a list of servers endpoints on the network.
	/// </summary>
	[SecuritySafeCritical]
	public sealed class NetworkLicenseDiscoverer : IDisposable
	{
		#region Constants
		/// <summary>
		/// The priority value set on the search thread. On exit, the original is restored only if
		/// this value is still current.
		/// </summary>
		internal const int PriorityLevel = 25;
		#endregion

		#region Fields
		internal Thread discoveryThread;
		/// <summary>
		/// Counts queued endpoint queries. SearchLoop waits for it to reach zero before signalling
		/// Finished.
		/// </summary>
		internal int pendingScans;
		internal readonly ManualResetEvent stopEvent = new ManualResetEvent(false);
		/// <summary>
		/// Set only when SearchLoop exits, so IsDiscovering is true from Discover until the loop
		/// has fully finished.
		/// </summary>
		internal readonly ManualResetEvent finishedEvent = new ManualResetEvent(false);
		internal EventHandler finishedHandler;
		internal EventHandler<FoundServerEventArgs> foundServerHandler;
		internal NlmEndpointType endpointType;
		internal int port;
		internal IList<Uri> servers;
		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new NetworkLicenseDiscoverer instance.
		/// </summary>
		/// <param name="port">The port to use for discovery requests.</param>
		public NetworkLicenseDiscoverer(int port)
			: this(port, NlmEndpointType.Monitor)
		{

		}
		/// <summary>
		/// Initializes a new NetworkLicenseDiscoverer instance.
		/// </summary>
		/// <param name="port">The port to use for discovery requests.</param>
		/// <param name="endpointType">The types of service endpoints to discover.</param>
		public NetworkLicenseDiscoverer(int port, NlmEndpointType endpointType)
		{
			this.servers = new List<Uri>();
			this.port = port;
			this.endpointType = endpointType;
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets or sets the type of endpoints to look for on each server.
		/// </summary>
		public NlmEndpointType EndpointType { get { return endpointType; } set { endpointType = value; } }
		/// <summary>
		/// Gets a value that indicates whether this NetworkLicenseDiscoverer is currently discovering servers.
		/// </summary>
		public bool IsDiscovering { get { return !finishedEvent.WaitOne(0, false); } }
		/// <summary>
		/// Gets or sets the port to use for discovery requests.
		/// </summary>
		public int Port { get { return port; } private set { port = value; } }
		/// <summary>
		/// Gets or sets the list of servers to use for license requests.
		/// </summary>
		public IList<Uri> Servers { get { return servers; } private set { servers = value; } }
		#endregion

		#region Events
		/// <summary>
		/// Occurs when discovery has finished.
		/// </summary>
		public event EventHandler Finished
		{
			add
			{
				EventHandler oldValue = this.finishedHandler;
				EventHandler newValue;
				do
				{
					oldValue = this.finishedHandler;
					newValue = (EventHandler)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.finishedHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				EventHandler oldValue = this.finishedHandler;
				EventHandler newValue;
				do
				{
					oldValue = this.finishedHandler;
					newValue = (EventHandler)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.finishedHandler, newValue, oldValue) != oldValue);
			}
		}
		/// <summary>
		/// Occurs when another server URI has been discovered.
		/// </summary>
		public event EventHandler<FoundServerEventArgs> FoundServer
		{
			add
			{
				EventHandler<FoundServerEventArgs> oldValue = this.foundServerHandler;
				EventHandler<FoundServerEventArgs> newValue;
				do
				{
					oldValue = this.foundServerHandler;
					newValue = (EventHandler<FoundServerEventArgs>)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.foundServerHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				EventHandler<FoundServerEventArgs> oldValue = this.foundServerHandler;
				EventHandler<FoundServerEventArgs> newValue;
				do
				{
					oldValue = this.foundServerHandler;
					newValue = (EventHandler<FoundServerEventArgs>)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.foundServerHandler, newValue, oldValue) != oldValue);
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Raises the Finished event.
		/// </summary>
		/// <param name="e">Event data</param>
		private void OnFinishedEvent(EventArgs e)
		{
			if (finishedHandler != null)
				finishedHandler(this, e);
		}
		/// <summary>
		/// Raises the FoundServer event.
		/// </summary>
		/// <param name="e">Event data</param>
		private void OnFoundServerEvent(FoundServerEventArgs e)
		{
			if (foundServerHandler != null)
				foundServerHandler(this, e);
		}
		/// <summary>
		/// Searches asynchronously for NetworkLicenseServers that are currently reachable on established ports.
		/// </summary>
		public void Discover()
		{
			Discover(NetworkLicenseClientMonitor.DefaultTimeout);
		}
		/// <summary>
		/// Searches asynchronously for NetworkLicenseServers that are currently reachable on established ports.
		/// </summary>
		/// <param name="timeout">The maximum amount of time to wait to find servers in milliseconds.  If servers are sent back, this timeout will be restarted.</param>
		public void Discover(int timeout)
		{
			// A second Discover during a running scan is ignored. The timeout of the first call
			// stays in force.
			if (discoveryThread != null) return;
			// Both events are reset before the thread starts, so IsDiscovering reads true right
			// after this call returns.
			stopEvent.Reset();
			finishedEvent.Reset();
			discoveryThread = new Thread(SearchLoop);
			discoveryThread.Name = "NetworkLicenseDiscoverer";
			discoveryThread.IsBackground = true;
			discoveryThread.Start(timeout);
		}
		/// <summary>
		/// Stops discovery and waits until it completes or the specified timeout expires.
		/// </summary>
		/// <param name="timeout">The maximum amount of time to wait for discovery to complete.</param>
		public void Stop(int timeout)
		{
			stopEvent.Set();
			// If the loop does not finish within the timeout, the thread is interrupted and
			// forgotten, so a later Discover can start a new one.
			if (discoveryThread != null && !finishedEvent.WaitOne(timeout, false))
			{
				discoveryThread.Interrupt();
				discoveryThread = null;
			}
		}
		/// <summary>
		/// Stops discovery and waits until it completes.
		/// </summary>
		public void Stop()
		{
			Stop(NetworkLicenseClientMonitor.DefaultTimeout);
		}
		/// <summary>
		/// Asks the server with the given name for its license endpoints and adds any new ones to the list of servers.
		/// </summary>
		private void NetServer_Found(object callback)
		{
			try
			{
				Uri address = Toolbox.MakeEndpointUri(callback as string, Port, NlmEndpointType.Discovery);
				// Skips names already listed, and skips all work once stop has been requested.
				if (Servers.Contains(address)) return;
				if (stopEvent.WaitOne(0, false)) return;
				try
				{
					using (DiscoveryClient discovery = new DiscoveryClient(address))
					{
						Uri[] addresses = discovery.GetEndpointAddresses(this.EndpointType);
						// A server that answers with no endpoints adds nothing.
						if (addresses == null || addresses.Length == 0) return;

						foreach (Uri uri in addresses)
						{
							// Worker threads add to the shared list concurrently. The lock keeps
							// the check and add together, so each URI is added and announced only
							// once.
							lock (this)
							{
								if (Servers.Contains(uri)) continue;
								Servers.Add(uri);
								this.OnFoundServerEvent(new FoundServerEventArgs(uri));
							}
						}
					}
				}
				catch (Exception ex)
				{
					// Unreachable or failing servers are expected during a scan and are ignored.
					// Any other exception propagates.
					if (!Toolbox.IsCommunicationException(ex)) 
						throw;
				}
			}
			finally
			{
				// Decrements on every path, including early returns, so the wait in SearchLoop can
				// finish.
				Interlocked.Decrement(ref pendingScans);
			}
		}
		/// <summary>
		/// Detects all available servers on the network.
		/// </summary>
		private void SearchLoop(object callback)
		{
			TimeoutWrapper timeout = new TimeoutWrapper((int)callback, false);
			int seed;
			int originalPriority;
			// Seed is the current priority value, later compared with PriorityLevel to decide
			// whether to restore.
			Toolbox.GetThreadPriority(out seed, out originalPriority);
			try
			{
				Toolbox.SetThreadPriority(PriorityLevel, originalPriority);
			}
			catch (SecurityException) { }

			try
			{
				do
				{
					IntPtr buffer = IntPtr.Zero;
					int servercount = -1, totalCount = -1;
					Dictionary<string, ServerCandidate> servers = new Dictionary<string, ServerCandidate>();
					// The discovery host entry is queried on every round, alongside the enumerated
					// machines.
					this.PingServer("Activity.DiscoveringServers");
					try
					{
						// Level 101 with maximum preferred length (-1) asks for all entries at
						// once. A failure or empty buffer waits 1 s and retries while time
						// remains.
						int result = NetServerEnum(null, 101, out buffer, -1, out servercount, out totalCount, -1, null, IntPtr.Zero);
						if (result != 0 || buffer == IntPtr.Zero)
						{
							// Nothing returned, sleep and try again later
							Thread.Sleep(1000);
							continue;
						}

						int pos = 0;
						for (int i = 0; i < servercount; i++)
						{
							pos += sizeof(int);
							// Rounds pos up to pointer alignment. On 64-bit, pos 4 becomes (4 + 7)
							// & ~7 = 8. On 32-bit it stays 4.
							pos = (pos + IntPtr.Size - 1) & ~(IntPtr.Size - 1);
							IntPtr ptr = (IntPtr)(buffer.ToInt64() + pos);
							string name = Marshal.PtrToStringAnsi(ptr);
							// Duplicate names in one round are skipped, and pos is only advanced
							// past an entry's remaining fields for a new name.
							if (!servers.ContainsKey(name))
							{
								AddServer(servers, name, buffer, pos);
								pos += IntPtr.Size + sizeof(int) + sizeof(int) + sizeof(int); // platform, versionMajor, verionMinor, type
								pos = (pos + IntPtr.Size - 1) & ~(IntPtr.Size - 1); // align
								pos += IntPtr.Size; // comment pointer
							}
						}
					}
					finally
					{
						// The buffer belongs to the native API and must be released with
						// NetApiBufferFree, even when parsing throws.
						if (buffer != IntPtr.Zero) NetApiBufferFree(buffer);
					}
					this.AddServers(servers);
					// Waits at most 3 s between rounds, less when the timeout has less time left.
					Thread.Sleep(Toolbox.Min(timeout.Value, 3000));
				} while (!stopEvent.WaitOne(0, false) && !timeout.IsExpired); // loop while not exiting
			}
			finally
			{
				// restore priority
				try
				{
					int tempPriority;
					int tempSeed;
					Toolbox.GetThreadPriority(out tempSeed, out tempPriority);
					// Priority is restored only if nothing else changed it since this loop set it.
					if (tempSeed == PriorityLevel)
						Toolbox.SetThreadPriority(seed, tempPriority);
				}
				catch (SecurityException) { }

				// wait for asynchronous searches to finish, 1/20 second per loop
				for (; this.pendingScans > 0 && !stopEvent.WaitOne(0, false); Thread.Sleep(50)) ;
				
				// Cleared before the event is set, so a Discover call from a Finished handler can
				// start a new scan.
				discoveryThread = null;
				finishedEvent.Set();
				this.OnFinishedEvent(EventArgs.Empty);
			}
		}
		private void AddServers(Dictionary<string, ServerCandidate> serverinfos)
		{
			List<ServerCandidate> sortable = new List<ServerCandidate>(serverinfos.Values);
			// Sorts by descending score, so likely servers are queued first: an NT server and
			// domain controller scores 2, an NT entry also flagged Unix scores -2.
			sortable.Sort(delegate(ServerCandidate x, ServerCandidate y) { return y.score.CompareTo(x.score); });
			foreach (ServerCandidate info in sortable)
			{
				this.PingServer(info.address);
			}
		}
		private static void AddServer(Dictionary<string, ServerCandidate> dict, string name, IntPtr ptr, int pos)
		{
			// Reads the type flags at a fixed offset from the entry's position.
			int flags = Marshal.ReadInt32(ptr, pos + IntPtr.Size + sizeof(int) + sizeof(int));
			// Entries without the NT flag are never queued.
			if ((flags & SV_TYPE_NT) != SV_TYPE_NT) return;
			ServerCandidate info = new ServerCandidate();
			info.address = name;
			if ((flags & SV_TYPE_SERVER) == SV_TYPE_SERVER) info.score += 1;
			if ((flags & SV_TYPE_DOMAIN_CTRL) == SV_TYPE_DOMAIN_CTRL) info.score += 1;
			if ((flags & SV_TYPE_SERVER_UNIX) == SV_TYPE_SERVER_UNIX) info.score -= 3;
			dict[name] = info;
		}
		/// <summary>
		/// Returns the WaitHandle used to signal when this NetworkLicenseDiscoverer instance has completed discovery of license servers.
		/// </summary>
		/// <returns>The WaitHandle used to signal when this NetworkLicenseDiscoverer instance has completed discovery of license servers.</returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public System.Threading.WaitHandle GetWaitHandle()
		{
			return finishedEvent;
		}
		/// <summary>
		/// Queues a check of the server at that address on the thread pool.
		/// </summary>
		/// <param name="address">The name of the server to check.</param>
		private void PingServer(string address)
		{
			Interlocked.Increment(ref pendingScans);
			ThreadPool.QueueUserWorkItem(NetServer_Found, address);
		}
		#endregion

		#region IDisposable Members

		/// <summary>
		/// Releases all resource used by this NetworkLicenseDiscoverer instance.
		/// </summary>
		public void Dispose()
		{
			Stop();
		}

		#endregion

		#region P/Invoke
		private const int SV_TYPE_SERVER = 0x2;
		private const int SV_TYPE_DOMAIN_CTRL = 0x8;
		private const int SV_TYPE_SERVER_UNIX = 0x800;
		private const int SV_TYPE_NT = 0x1000;

		[DllImport("netapi32", CharSet = CharSet.Unicode)]
		private static extern int NetApiBufferFree(IntPtr p0);
		[DllImport("netapi32", CharSet = CharSet.Unicode)]
		private static extern int NetServerEnum(string p0, Int32 p1, out IntPtr p2, Int32 p3, out Int32 p4, out Int32 p5, Int32 p6, string p7, IntPtr p8);
		#endregion

		#region Nested Types
		internal class ServerCandidate
		{
			internal string address;
			internal int score;
		}

		private class DiscoveryClient : ClientBase<INetworkLicenseDiscovery>, INetworkLicenseDiscovery
		{
			public DiscoveryClient(Uri address)
				: base(Toolbox.ResolveBinding(address), new EndpointAddress(address.ToString()))
			{
				// Each endpoint query gives up after 3 s, so silent hosts cannot hold up
				// pendingScans for long.
				InnerChannel.OperationTimeout = TimeSpan.FromSeconds(3);
			}

			public Uri[] GetEndpointAddresses(NlmEndpointType endpointType)
			{
				return Channel.GetEndpointAddresses(endpointType);
			}
		}
		#endregion
	}
}
