using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using ZaltaVex.Licensing.v5;

namespace ZaltaVex.Licensing.Nlm.v5
{
	/// <summary>
	/// Automates management of a NLM license.  Handles reconnections and network discovery.
	/// </summary>
	public sealed class NetworkLicenseClientMonitor : IDisposable
	{
		#region Constants
		internal const int DefaultTimeout = 60000;
		#endregion

		#region Fields
		internal NetworkLicenseClient client;
		internal Type licenseType;
		internal LicenseValidationRequestInfo requestInfo;
		internal EventHandler connectedHandler;
		internal CancelEventHandler deadConnectionHandler;
		internal CancelEventHandler lostConnectionHandler;
		internal EventHandler<NetworkLicenseClientEventArgs> lostLicenseHandler;
		internal NetworkLicenseDiscoverer discoverer;
		internal bool hasLostConnection;
		internal bool hasTriedToConnect;
		internal NetworkLicenseClientLimit limit;
		internal NetworkLicenseClientEventArgs lostLicenseReason;
		#endregion

		#region Constructors
		/// <summary>
		/// Initializes a new NetworkLicenseClientMonitor instance.
		/// </summary>
		/// <param name="limit">The NetworkLicenseClientLimit for this NetworkLicenseClientMonitor instance.</param>
		public NetworkLicenseClientMonitor(NetworkLicenseClientLimit limit)
		{
			// The limit supplies the pool id, certificate and port, so it must be present before
			// the client and discoverer can be built.
			if (limit == null) throw new ArgumentNullException("limit");
			this.limit = limit;
			client = new NetworkLicenseClient(limit.LicensePoolId, limit.Certificate);
			// Every client notification is routed through this monitor so the public events and
			// the relicensing logic run in one place.
			client.LostConnection += ClientLostConnection;
			client.LostLicense += ClientLicenseLost;
			client.Connected += ClientConnected;
			client.DeadConnectionDetected += DiscoveredTimeout;
			// The discoverer uses the limit's resolved port, so it only finds servers listening on
			// the same port this client would use.
			discoverer = new NetworkLicenseDiscoverer(limit.ResolvedPort);
		}
		#endregion

		#region Properties
		/// <summary>
		/// Gets the remaining time until the monitor kills the current connection.
		/// </summary>
		public TimeSpan DeadConnectionTimeoutRemaining
		{
			get
			{
				if (client != null) return client.DeadConnectionTimeoutRemaining; else return TimeSpan.Zero;
			}
		}
		/// <summary>
		/// Gets or sets a value that indicates whether this NetworkLicenseClientMonitor instance has a license to use the application.
		/// </summary>
		public bool HasLicense
		{
			get
			{
				// A current checkout counts as licensed even with no connection. The expiry is
				// compared against local time here.
				if (Limit != null && Limit.CheckedOutUntil > DateTime.Now) return true;
				if (client != null) return client.HasLicense; else return false;
			}
		}
		/// <summary>
		/// Gets a value that indicates whether this NetworkLicenseClientMonitor instance has a grace period license to use the application.
		/// </summary>
		public bool HasGraceLicense
		{
			get
			{
				// A grace license is reported only while HasLicense is also true, so an expired
				// checkout with no live license never reads as grace.
				return this.HasLicense && client != null && client.HasGraceLicense;
			}
		}
		/// <summary>
		/// Gets or sets the NetworkLicenseDiscoverer instance used by this NetworkLicenseClientMonitor.
		/// </summary>
		public NetworkLicenseDiscoverer Discoverer { get { return discoverer; } private set { discoverer = value; } }
		/// <summary>
		/// Gets or sets a value that indicates whether this NetworkLicenseClientMonitor instance has lost its license at some point in the lifetime of this connection.
		/// </summary>
		public bool HasLostConnection { get { return hasLostConnection; } private set { hasLostConnection = value; } }
		/// <summary>
		/// Gets or sets a value that indicates whether this NetworkLicenseClientMonitor instance has tried to open up a connection at some point in the lifetime of this connection.
		/// </summary>
		public bool HasTriedToConnect { get { return hasTriedToConnect; } private set { hasTriedToConnect = value; } }
		/// <summary>
		/// Gets or sets a value that indicates whether this NetworkLicenseClientMonitor instance is connected to a server.
		/// </summary>
		public bool IsConnected
		{
			get
			{
				return client != null && client.IsConnected;
			}
		}
		/// <summary>
		/// Gets or sets the NetworkLicenseClientLimit that this NetworkLicenseClientMonitor instance is using.
		/// </summary>
		public NetworkLicenseClientLimit Limit { get { return limit; } private set { limit = value; } }
		/// <summary>
		/// Gets or sets the NetworkLicenseClientEventArgs that the server returned as part of the most recent licensing action.
		/// </summary>
		public NetworkLicenseClientEventArgs LostLicenseReason { get { return lostLicenseReason; } private set { lostLicenseReason = value; } }
		#endregion

		#region Events
		/// <summary>
		/// Occurs when the connection has been opened.
		/// </summary>
		public event EventHandler Connected
		{
			add
			{
				// Lock-free add: the combined delegate is retried until no other thread has
				// swapped the field in between, so a concurrent subscription is never lost.
				EventHandler oldValue = this.connectedHandler;
				EventHandler newValue;
				do
				{
					oldValue = this.connectedHandler;
					newValue = (EventHandler)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.connectedHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				EventHandler oldValue = this.connectedHandler;
				EventHandler newValue;
				do
				{
					oldValue = this.connectedHandler;
					newValue = (EventHandler)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.connectedHandler, newValue, oldValue) != oldValue);
			}
		}
		/// <summary>
		/// Occurs when a dead connection has been detected.  Cancel this event to stop the connection from being closed.
		/// </summary>
		public event CancelEventHandler DeadConnectionDetected
		{
			add
			{
				CancelEventHandler oldValue = this.deadConnectionHandler;
				CancelEventHandler newValue;
				do
				{
					oldValue = this.deadConnectionHandler;
					newValue = (CancelEventHandler)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.deadConnectionHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				CancelEventHandler oldValue = this.deadConnectionHandler;
				CancelEventHandler newValue;
				do
				{
					oldValue = this.deadConnectionHandler;
					newValue = (CancelEventHandler)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.deadConnectionHandler, newValue, oldValue) != oldValue);
			}
		}
		/// <summary>
		/// Occurs when the connection has been lost.  Cancel this event to stop the connection from being closed.
		/// </summary>
		public event CancelEventHandler LostConnection
		{
			add
			{
				CancelEventHandler oldValue = this.lostConnectionHandler;
				CancelEventHandler newValue;
				do
				{
					oldValue = this.lostConnectionHandler;
					newValue = (CancelEventHandler)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.lostConnectionHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				CancelEventHandler oldValue = this.lostConnectionHandler;
				CancelEventHandler newValue;
				do
				{
					oldValue = this.lostConnectionHandler;
					newValue = (CancelEventHandler)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.lostConnectionHandler, newValue, oldValue) != oldValue);
			}
		}
		/// <summary>
		/// Occurs when the current license has expired or become invalid.  Set Handled on this event to stop the monitor from reloading the license.
		/// </summary>
		public event EventHandler<NetworkLicenseClientEventArgs> LostLicense
		{
			add
			{
				EventHandler<NetworkLicenseClientEventArgs> oldValue = this.lostLicenseHandler;
				EventHandler<NetworkLicenseClientEventArgs> newValue;
				do
				{
					oldValue = this.lostLicenseHandler;
					newValue = (EventHandler<NetworkLicenseClientEventArgs>)Delegate.Combine(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.lostLicenseHandler, newValue, oldValue) != oldValue);
			}
			remove
			{
				EventHandler<NetworkLicenseClientEventArgs> oldValue = this.lostLicenseHandler;
				EventHandler<NetworkLicenseClientEventArgs> newValue;
				do
				{
					oldValue = this.lostLicenseHandler;
					newValue = (EventHandler<NetworkLicenseClientEventArgs>)Delegate.Remove(oldValue, value);
				} while (Interlocked.CompareExchange(ref this.lostLicenseHandler, newValue, oldValue) != oldValue);
			}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Raises the Connected event.
		/// </summary>
		/// <param name="e">Event data.</param>
		private void OnConnectedEvent(EventArgs e)
		{
			// Reconnecting clears the lost flag, so a later drop raises relicensing again instead
			// of being ignored as a repeat.
			lock (this) { this.hasLostConnection = false; }
			if (connectedHandler != null)
				connectedHandler(this, e);
		}
		/// <summary>
		/// Raises the DeadConnectionDetected event.
		/// </summary>
		/// <param name="e">Event data</param>
		private void OnDeadConnectionDetectedEvent(CancelEventArgs e)
		{
			if (deadConnectionHandler != null)
				deadConnectionHandler(this, e);
		}
		/// <summary>
		/// Raises the LostConnection event.
		/// </summary>
		/// <param name="e">Event data</param>
		private void OnLostConnectionEvent(CancelEventArgs e)
		{
			// Handlers run before the once-only guard below, so subscribers see every loss, while
			// relicensing runs at most once per loss.
			if (lostConnectionHandler != null)
				lostConnectionHandler(this, e);
			lock(this)
			{
				// Only the first loss since the last Connected goes on to relicense. Later losses
				// stop here until OnConnectedEvent resets the flag.
				if (this.HasLostConnection) return;
				this.HasLostConnection = true;
			}
			// A handler that sets Cancel stops relicensing, but the loss is still recorded.
			if (e.Cancel) return;
			
			// Disconnected pools and license types that handle their own validation requests are
			// not reloaded from here.
			if (Limit.IsDisconnectedLicensePool || SecureLicenseManager.HandlesValidationRequest(licenseType, null))
			{
				return;
			}

			// Try to relicense
			if (!Monitor.TryEnter(SecureLicenseManager.SyncRoot))
				return;
			// The lock is only probed and released at once. Relicensing is skipped while another
			// thread holds SyncRoot, which keeps this callback from blocking on it.
			Monitor.Exit(SecureLicenseManager.SyncRoot);
			SecureLicenseManager.RaiseLicenseReload(Limit, "ConnectionLost", null, licenseType, requestInfo, null);
		}
		/// <summary>
		/// Raises the LostLicense event.
		/// </summary>
		/// <param name="e">Event data</param>
		private void OnLostLicenseEvent(NetworkLicenseClientEventArgs e)
		{
			if (this.lostLicenseHandler != null)
				lostLicenseHandler(this, e);
			// Handled lets a subscriber keep the monitor from recording the reason or reloading.
			if (e.Handled) return;

			lock (this)
			{
				lostLicenseReason = e;
				hasLostConnection = true;
			}

			// Stop trying to license
			if (this.Limit.IsDisconnectedLicensePool) return;

			string errorId = e.ErrorId;
			if (errorId == null) return;

			// Of all error ids, only "InvalidCertificate" goes on to a reload. Any other id,
			// including "LicenseExpired", returns here.
			if (errorId == "LicenseExpired" || errorId != "InvalidCertificate")
				return;

			SecureLicenseManager.RaiseLicenseReload(Limit, "LostLicense", null, licenseType, requestInfo, null);
		}
		/// <summary>
		/// Attempts to open a connection to a specified URI.
		/// </summary>
		/// <param name="uri">The URI to connect to.</param>
		/// <param name="context">The SecureLicenseContext to associate with this connection.</param>
		/// <returns>True if a valid license was sucessfully retrieved from the server, otherwise false.</returns>
		public bool Connect(Uri uri, SecureLicenseContext context)
		{
			if (uri == null) throw new ArgumentNullException("uri");
			if (context == null) throw new ArgumentNullException("context");
			// Both steps must succeed: the connection is made first, then a seat is requested with
			// the same validation record.
			return this.Connect(uri, context.GetValidationRecord()) && this.RequestLicense(context.GetValidationRecord());
		}
		/// <summary>
		/// Attempts to open a connection to a specified URI.
		/// </summary>
		/// <param name="uri">The URI to connect to.</param>
		/// <param name="context">The SecureLicenseContext to associate with this connection.</param>
		/// <param name="completedHandler">The handler called when the connection attempt is complete.  Within this handler, use the AsyncValidationRequest.TargetResult property to access the result of the initial license validation.</param>
		/// <returns>The AsyncValidationRequest that tracks the connection attempt.</returns>
		public AsyncValidationRequest ConnectAsync(Uri uri, SecureLicenseContext context, EventHandler completedHandler)
		{
			if (uri == null) throw new ArgumentNullException("uri");
			if (context == null) throw new ArgumentNullException("context");
			// The URI travels in the args array. The private Connect overload reads it back as
			// args[0].
			return new AsyncValidationRequest(new AsyncValidationMethod(this.Connect), context, true, new object[] { uri }, completedHandler);
		}
		/// <summary>
		/// Attempts to connect to the server that will authorize this connection.  Uses auto-discovery if no server is specified.
		/// </summary>
		/// <param name="context">The SecureLicenseContext to associate with this connection.</param>
		/// <returns>The result of the connection attempt.</returns>
		public ValidationResult Connect(SecureLicenseContext context)
		{
			if (context == null) throw new ArgumentNullException("context");
			// A repeat call on a live connection returns at once, without discovery or new
			// validation.
			if (this.hasTriedToConnect && client != null && client.IsConnected)
				return ValidationResult.Success;
			this.HasTriedToConnect = true;

			// The feature type and request info are kept for the later reloads raised by
			// connection loss, checkout and checkin.
			this.licenseType = context.GetFeatureType();
			this.requestInfo = context.GetValidationInfo();

			ValidationRecord record = new ValidationRecord("ServerConnect", this);
			if (client == null)
				throw new ObjectDisposedException("NetworkLicenseClientMonitor");
			// The last address that worked is tried first. If there is none, the environment's
			// EndpointAddress is used, and discovery runs only when both give no connection.
			Uri lastSuccess = Limit.LastSuccessfulAddress;
			if (lastSuccess == null)
				lastSuccess = Toolbox.GetEnvironmentVariable(context.GetSnapshot(), "EndpointAddress") as Uri;
			if (lastSuccess != null && Connect(lastSuccess, record))
				return ValidationResult.Success;

			if (Limit.AutoDiscover)
			{
				// Servers are tried while the scan is still running, every 250 ms, so the first
				// usable one wins without waiting for the full timeout.
				Discoverer.Discover(DefaultTimeout);
				while (Discoverer.IsDiscovering)
				{
					if (FoundServer(record) == ValidationResult.Success)
						return ValidationResult.Success;
					Thread.Sleep(250);
				}
				// One more pass after discovery ends picks up servers added in the last interval.
				if (FoundServer(record) == ValidationResult.Success)
					return ValidationResult.Success;
			}

			if (context.RequiresLicense())
			{
				SecureLicenseManager.RaiseForbidden(record);
			}
			SecureLicenseManager.RaiseValidationFailed(context, record);
			// Even after failing, a checkout that has not expired answers LicenseRequired without
			// showing the server prompt.
			if(Limit.CheckedOutUntil > DateTime.UtcNow)
				return ValidationResult.LicenseRequired;
			// Last resort: hands the choice to the reload form through the context overload of
			// FoundServer.
			return FoundServer(context);
		}
		/// <summary>
		/// Attempts to find a valid license from an address discovered in the discoverer's list of servers.
		/// </summary>
		private ValidationResult FoundServer(ValidationRecord record)
		{
			// Servers are tried in the order discovery added them. The first success stops
			// discovery.
			if (Discoverer.Servers.Count > 0)
			{
				foreach (Uri uri in Discoverer.Servers)
				{
					// We found the server, try to connect
					if (this.Connect(uri, record))
					{
						Discoverer.Stop();
						return ValidationResult.Success;
					}
				}
			}
			return ValidationResult.LicenseRequired;
		}
		/// <summary>
		/// Disconnect from the server.
		/// </summary>
		public void Disconnect()
		{
			// Unlike Dispose, this has no null check, so a second call on the same monitor fails.
			client.Dispose();
			client = null;
		}
		/// <summary>
		/// Checks out a license from the NLM pool to the current client.
		/// </summary>
		/// <exception cref="NetworkLicenseException">Thrown when the connection is closed.</exception>
		public void Checkout()
		{
			if (!this.IsConnected) 
				throw new NetworkLicenseException("NoConnection");

			SecureLicenseManager.RaiseLicenseReload(Limit, "Checkout", null, this.licenseType, this.requestInfo, null);
		}
		/// <summary>
		/// Checks out a license from the NLM pool to the current client.
		/// </summary>
		/// <param name="checkOutUntil">The UTC expiration date of this lease.</param>
		/// <param name="reason">The reason data to send to the NLM server.</param>
		/// <exception cref="NetworkLicenseException">Thrown when the connection is closed.</exception>
		public void Checkout(DateTime checkOutUntil, string reason)
		{
			// The expiry the server grants replaces the requested one in the limit, and HasLicense
			// reads that value.
			Limit.CheckedOutUntil = client.Checkout(checkOutUntil, reason);
		}
		/// <summary>
		/// Checks in a license from the NLM pool to the current client.
		/// </summary>
		/// <exception cref="NetworkLicenseException">Thrown when the connection is closed.</exception>
		public void Checkin()
		{
			this.Checkin(false);
		}
		/// <summary>
		/// Checks in a license from the NLM pool to the current client.
		/// </summary>
		/// <param name="silent">True if the license should be checked back in to the pool without alerting the user.</param>
		/// <exception cref="NetworkLicenseException">Thrown when the connection is closed.</exception>
		public void Checkin(bool silent)
		{
			if (!this.IsConnected) throw new NetworkLicenseException("NoConnection");
			// A silent checkin returns the seat directly and clears the local expiry to MinValue.
			// Otherwise the reload UI handles it.
			if (silent)
			{
				client.Checkin();
				Limit.CheckedOutUntil = DateTime.MinValue;
				return;
			}

			SecureLicenseManager.RaiseLicenseReload(Limit, "Checkin", null, this.licenseType, this.requestInfo, null);
		}
		/// <summary>
		/// Requests a license to use the application from the automated NLM pool.
		/// </summary>
		/// <returns>True if a license to use the application has been retrieved from the server pool, otherwise false.</returns>
		/// <exception cref="NetworkLicenseException">Thrown when the connection is closed.</exception>
		public bool RequestLicense(ValidationRecord record)
		{
			if (!this.IsConnected) throw new NetworkLicenseException("NoConnection");
			try
			{
				// The limit's expiry is copied only after RequestUse returns. On failure the
				// previous value stays.
				client.RequestUse();
				Limit.CheckedOutUntil = client.CheckedOutUntil;
			}
			catch (NetworkLicenseException ex)
			{
				// A null record means the failure is silent: false is returned and nothing is
				// logged.
				if(record != null)
					record.AddError(ex.ToRecord());
				return false;
			}
			return true;
		}
		private ValidationResult Connect(SecureLicenseContext context, bool showUi, object[] args)
		{
			Uri uri = args[0] as Uri;
			// Errors are recorded only when UI is allowed. Otherwise the record is null and
			// failures are silent.
			if (!Connect(uri, showUi ? context.GetValidationRecord() : null))
				return ValidationResult.LicenseRequired;
			return ValidationResult.Success;
		}
		private ValidationResult FoundServer(SecureLicenseContext context)
		{
			// Abort, Retry and Ignore all map to Retry. OK means a server was found and Cancel
			// means the user gave up.
			switch (SecureLicenseManager.RaiseReload(context, Limit, "CheckForServer"))
			{
				case FormResult.OK: return ValidationResult.Success;
				case FormResult.Abort:
				case FormResult.Retry:
				case FormResult.Ignore: return ValidationResult.Retry;
				case FormResult.Cancel: return ValidationResult.Canceled;
				default: return ValidationResult.LicenseRequired;
			}
		}
		/// <summary>
		/// Connects to a specified URI.
		/// </summary>
		/// <param name="uri">The URI to connect to.</param>
		/// <returns>True if a valid license was sucessfully retrieved from the server, otherwise false.</returns>
		private bool Connect(Uri uri, ValidationRecord record)
		{
			try
			{
				if(client.IsConnected)
				{
					// An existing connection to the same URI is reused. A connection to a
					// different address is closed first.
					if(client.ServerAddress == uri)
						return true;
					client.Close();
				}
				client.Connect(uri);
				// The request result is not checked, so a connected server whose seat request
				// fails still counts as success and becomes LastSuccessfulAddress.
				RequestLicense(record);
				Limit.LastSuccessfulAddress = uri;
				return true;
			}
			catch (Exception ex)
			{
				if (record != null)
				{
					// Any exception is logged as fatal for this address, and the "ConnectFailed"
					// warning below is added as well.
					record.AddError("ServerConnect", this, ex, ErrorSeverity.Fatal);
				}
			}
			if (record != null)
			{
				record.AddError("ConnectFailed", this, null, ErrorSeverity.Warning, uri);
			}
			return false;
		}
		private void DiscoveredTimeout(object sender, EventArgs e)
		{
			OnDeadConnectionDetectedEvent(new CancelEventArgs());
		}
		private void ClientLicenseLost(object sender, NetworkLicenseClientEventArgs e)
		{
			OnLostLicenseEvent(e);
		}
		private void ClientLostConnection(object sender, EventArgs e)
		{
			OnLostConnectionEvent(new CancelEventArgs());
		}
		private void ClientConnected(object sender, EventArgs e)
		{
			OnConnectedEvent(e);
		}
		#endregion

		#region IDisposable Members
		/// <summary>
		/// Releases all resource used by this NetworkLicenseClient instance.
		/// </summary>
		public void Dispose()
		{
			// Repeated calls are harmless. After disposal, client is null and Connect throws
			// ObjectDisposedException.
			if (client == null) return;
			client.Dispose();
			client = null;
		}
		#endregion
	}
}
