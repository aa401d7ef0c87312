/*
 * Runs the client side of a network license session against a license server. Connect opens a
 * NetworkLicenseMonitorClient channel and does a Diffie-Hellman exchange inside the Connect
 * message. It checks the reply with the certificate and keeps the derived session key and the
 * timing values the server sent. Every later request goes through SendMessage, which encrypts with
 * that key, rejects replies whose RequestId does not match, and tears the connection down on
 * communication failures. RequestUse takes a license and starts a background STA heartbeat thread.
 * Checkout and Checkin set or clear an offline period that a timer watches, and the server can
 * push a Boot message through the OnMessage callback.
 */
namespace ZaltaVex.Licensing.Nlm.v5
{
    using ZaltaVex.Licensing.v5;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Security.Principal;
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Threading;
    using System.Timers;

    /// <summary>
    /// With ConcurrencyMode.Multiple, WCF may deliver callbacks such as OnMessage while an outgoing
    /// call is still in progress. For that reason SendMessage, Close and OnLostConnection take
    /// lock(this) before touching the session state.
    /// </summary>
    [CallbackBehavior(ConcurrencyMode=ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults=true)]
    public sealed class NetworkLicenseClient : IDisposable, INetworkLicenseClientCallback
    {
        /// <summary>
        /// Set to true by RequestUse and by successful heartbeats. It is cleared only inside
        /// RevokeLicense, and that method raises LostLicense when it clears it.
        /// </summary>
        bool LicenseHeld;
        TimeSpan HeartbeatIntervalValue;
        string IsolationKeyValue;
        bool AutoReconnectDisabled;
        NetworkLicenseCertificate CertificateValue;
        /// <summary>
        /// UTC end of an offline checkout. DateTime.MinValue means no checkout is in effect;
        /// SetCheckedOutUntil and Checkin treat it as that sentinel.
        /// </summary>
        DateTime CheckedOutUntilValue;
        TimeSpan DeadConnectionTimeoutValue;
        /// <summary>
        /// Stamped with local time (DateTime.Now), unlike the checkout times, which are kept in
        /// UTC.
        /// </summary>
        DateTime LastHeartbeatValue;
        int ProcessIdValue;
        Uri ServerAddressValue;
        private string TestCommandValue;
        NetworkLicenseMonitorClient MonitorValue;
        NetworkLicenseMessage LastResponseValue;
        Machine MachineValue;
        TimeSpan MaximumCheckoutLengthValue;
        /// <summary>
        /// Set by StopHeartbeat and cleared by StartHeartbeat. HeartbeatLoop polls it so it can
        /// exit between heartbeats.
        /// </summary>
        private bool StopRequested;
        System.Timers.Timer CheckoutTimer;
        /// <summary>
        /// Derived in Connect and set to null by Close and OnLostConnection. SendMessage treats
        /// null as "no session" and either reconnects or skips. Close sends Release and Disconnect
        /// only while it is non-null.
        /// </summary>
        byte[] SessionKey;
        /// <summary>
        /// Reset when Connect succeeds and set at the end of every Close. A Close that finds
        /// CloseRequested already set waits on this signal for up to WaitTimeoutMilliseconds before
        /// going on.
        /// </summary>
        readonly ManualResetEvent ConnectSignal;
        /// <summary>
        /// 30000 ms, or 30 seconds. It bounds how long StopHeartbeat waits for the heartbeat thread
        /// and how long Close waits on ConnectSignal.
        /// </summary>
        private const int WaitTimeoutMilliseconds = 30000;
        /// <summary>
        /// Signaled means no heartbeat loop is running. It starts signaled, HeartbeatLoop resets it
        /// on entry and sets it on exit, StartHeartbeat launches a thread only while it is
        /// signaled, and IsRunning reports its inverse.
        /// </summary>
        readonly ManualResetEvent RunningGate;
        /// <summary>
        /// Set for the duration of Close and reset in Close's finally block. HeartbeatLoop polls
        /// it, including inside its 100 ms waits, so a running loop stops soon after Close begins.
        /// </summary>
        readonly ManualResetEvent CloseRequested;
        /// <summary>
        /// Created fresh by each HeartbeatLoop run and restarted after every heartbeat send that
        /// does not throw. When it expires, the loop ends and raises DeadConnectionDetected.
        /// </summary>
        TimeoutWrapper DeadConnectionTimer;
        EventHandler DeadConnectionDetectedHandler;
        EventHandler LostConnectionHandler;
        EventHandler<NetworkLicenseClientEventArgs> LostLicenseHandler;
        EventHandler ConnectedHandler;
        bool GraceLicense;
        Thread HeartbeatThread;
        /// <summary>
        /// True only after Connect has stored the session key and timings. Close and
        /// OnLostConnection clear it. IsConnected requires it, so a channel that is open but has
        /// not finished the handshake does not count as connected.
        /// </summary>
        private bool ConnectionEstablished;
        public const int MinimumProtocolVersion = 3;
        public static readonly TimeSpan MinimumHeartbeat;
        public const int ProtocolVersion = 3;
        public const int MaximumProtocolVersion = 3;
        public static readonly TimeSpan DefaultDeadConnection;
        public const string DefaultHostName = "localhost";
		
		public const int DefaultPort = 80;

        /// <summary>
        /// The certificate is required because Connect uses it to verify the server's reply. The
        /// process id is read once here; if it cannot be read, ProcessId is set to -1 instead, and
        /// that value is then stamped on every message.
        /// </summary>
        public NetworkLicenseClient(string isolationKey, NetworkLicenseCertificate certificate)
        {
            RunningGate = new ManualResetEvent(true);
            CloseRequested = new ManualResetEvent(false);
            ConnectSignal = new ManualResetEvent(false);
            if (certificate == null)
            {
				throw new ArgumentNullException("CertificateRequiredOnClient");
            }
            IsolationKeyValue = isolationKey;
            LastHeartbeatValue = DateTime.MinValue;
            CertificateValue = certificate;
            CheckedOutUntilValue = DateTime.MinValue;
            try
            {
                ProcessIdValue = Process.GetCurrentProcess().Id;
            }
            catch
            {
                ProcessId = -1;
            }
        }

        /// <summary>
        /// These are fixed defaults. The dead-connection timeout the heartbeat actually uses comes
        /// from the server's Connect reply.
        /// </summary>
        static NetworkLicenseClient()
        {
            DefaultDeadConnection = TimeSpan.FromMinutes(15.0);
            MinimumHeartbeat = TimeSpan.FromSeconds(1.0);
        }

        /// <summary>
        /// StopCheckoutTimer, which Close calls, only disposes a timer that is enabled. A one-shot
        /// timer that has already fired stays disabled but undisposed, so Dispose releases it here.
        /// </summary>
        public void Dispose()
        {
            Close();
            if (CheckoutTimer != null)
            {
                CheckoutTimer.Dispose();
            }
        }

        public NetworkLicenseCertificate Certificate
        {
            get
            {
                return CertificateValue;
            }
            private set
            {
                CertificateValue = value;
            }
        }

        public DateTime CheckedOutUntil
        {
            get
            {
                return CheckedOutUntilValue;
            }
            private set
            {
                CheckedOutUntilValue = value;
            }
        }

        public TimeSpan DeadConnectionTimeout
        {
            get
            {
                return DeadConnectionTimeoutValue;
            }
            private set
            {
                DeadConnectionTimeoutValue = value;
            }
        }

        /// <summary>
        /// Before any heartbeat loop has created DeadConnectionTimer, this reports the full
        /// timeout. For example, with a 15-minute timeout and no loop run yet, it returns 15
        /// minutes.
        /// </summary>
        public TimeSpan DeadConnectionTimeoutRemaining
        {
            get
            {
                if (DeadConnectionTimer != null)
                {
                    return DeadConnectionTimer.Remaining;
                }
                return DeadConnectionTimeout;
            }
        }

        /// <summary>
        /// When true, SendMessage throws ServerNotAvailable on a closed channel or missing session
        /// key instead of calling Reconnect.
        /// </summary>
        public bool DontAutoReconnect
        {
            get
            {
                return AutoReconnectDisabled;
            }
            set
            {
                AutoReconnectDisabled = value;
            }
        }

        /// <summary>
        /// RevokeLicense clears HasLicense but leaves GraceLicense as it was. ANDing the two hides
        /// a grace flag left over from a license that is no longer held.
        /// </summary>
        public bool HasGraceLicense
        {
            get
            {
                return (GraceLicense && HasLicense);
            }
        }

        public bool HasLicense
        {
            get
            {
                return LicenseHeld;
            }
            private set
            {
                LicenseHeld = value;
            }
        }

        public TimeSpan HeartbeatInterval
        {
            get
            {
                return HeartbeatIntervalValue;
            }
            private set
            {
                HeartbeatIntervalValue = value;
            }
        }

        public bool IsConnected
        {
            get
            {
                return ((Monitor != null) && (Monitor.State == CommunicationState.Opened) && this.ConnectionEstablished);
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public string IsolationKey
        {
            get
            {
                return IsolationKeyValue;
            }
            private set
            {
                IsolationKeyValue = value;
            }
        }

        /// <summary>
        /// WaitOne(0) tests the gate without blocking. An unsignaled gate means a heartbeat loop is
        /// active.
        /// </summary>
        public bool IsRunning
        {
            get
            {
                return !RunningGate.WaitOne(0, false);
            }
        }

        public DateTime LastHeartbeat
        {
            get
            {
                return LastHeartbeatValue;
            }
            private set
            {
                LastHeartbeatValue = value;
            }
        }

        public NetworkLicenseMessage LastResponse
        {
            get
            {
                return LastResponseValue;
            }
            private set
            {
                LastResponseValue = value;
            }
        }

        /// <summary>
        /// When set, the machine is attached to the Connect message and to every message
        /// SendMessage sends.
        /// </summary>
        public Machine Machine
        {
            get
            {
                return MachineValue;
            }
            set
            {
                MachineValue = value;
            }
        }

        public TimeSpan MaximumCheckoutLength
        {
            get
            {
                return MaximumCheckoutLengthValue;
            }
            private set
            {
                MaximumCheckoutLengthValue = value;
            }
        }

        public NetworkLicenseMonitorClient Monitor
        {
            get
            {
                return MonitorValue;
            }
            private set
            {
                MonitorValue = value;
            }
        }

        public int ProcessId
        {
            get
            {
                return ProcessIdValue;
            }
            set
            {
                ProcessIdValue = value;
            }
        }

        public Uri ServerAddress
        {
            get
            {
                return ServerAddressValue;
            }
            private set
            {
                ServerAddressValue = value;
            }
        }

        /// <summary>
        /// Applied once: AttachTestCommand adds it to the next outgoing message and then sets it to
        /// null.
        /// </summary>
        [Browsable(false), EditorBrowsable(EditorBrowsableState.Never)]
        public string TestCommand
        {
            get
            {
                return this.TestCommandValue;
            }
            set
            {
                this.TestCommandValue = value;
            }
        }

        /// <summary>
        /// Lock-free add and remove. The combined delegate is stored only if the field still holds
        /// the value it was built from; otherwise the loop retries with the newer value, so
        /// concurrent subscriptions are not lost. The other three events below use the same
        /// pattern.
        /// </summary>
        public event EventHandler Connected
        {
            add
            {
                EventHandler original;
				EventHandler current = this.ConnectedHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Combine(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.ConnectedHandler, combined, original);
                }
                while (current != original);
            }
            remove
            {
                EventHandler original;
				EventHandler current = this.ConnectedHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Remove(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.ConnectedHandler, combined, original);
                }
                while (current != original);
            }
        }

        public event EventHandler DeadConnectionDetected
        {
            add
            {
                EventHandler original;
				EventHandler current = this.DeadConnectionDetectedHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Combine(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.DeadConnectionDetectedHandler, combined, original);
                }
                while (current != original);
            }
            remove
            {
                EventHandler original;
				EventHandler current = this.DeadConnectionDetectedHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Remove(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.DeadConnectionDetectedHandler, combined, original);
                }
                while (current != original);
            }
        }

        public event EventHandler LostConnection
        {
            add
            {
                EventHandler original;
				EventHandler current = this.LostConnectionHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Combine(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.LostConnectionHandler, combined, original);
                }
                while (current != original);
            }
            remove
            {
                EventHandler original;
				EventHandler current = this.LostConnectionHandler;
                do
                {
                    original = current;
                    EventHandler combined = (EventHandler) Delegate.Remove(original, value);
					current = Interlocked.CompareExchange<EventHandler>(ref this.LostConnectionHandler, combined, original);
                }
                while (current != original);
            }
        }

        public event EventHandler<NetworkLicenseClientEventArgs> LostLicense
        {
            add
            {
                EventHandler<NetworkLicenseClientEventArgs> original;
                EventHandler<NetworkLicenseClientEventArgs> current = this.LostLicenseHandler;
                do
                {
                    original = current;
                    EventHandler<NetworkLicenseClientEventArgs> combined = (EventHandler<NetworkLicenseClientEventArgs>)Delegate.Combine(original, value);
					current = Interlocked.CompareExchange<EventHandler<NetworkLicenseClientEventArgs>>(ref this.LostLicenseHandler, combined, original);
                }
                while (current != original);
            }
            remove
            {
                EventHandler<NetworkLicenseClientEventArgs> original;
                EventHandler<NetworkLicenseClientEventArgs> current = this.LostLicenseHandler;
                do
                {
                    original = current;
                    EventHandler<NetworkLicenseClientEventArgs> combined = (EventHandler<NetworkLicenseClientEventArgs>)Delegate.Remove(original, value);
					current = Interlocked.CompareExchange<EventHandler<NetworkLicenseClientEventArgs>>(ref this.LostLicenseHandler, combined, original);
                }
                while (current != original);
            }
        }

        /// <summary>
        /// Handlers always run on an STA thread. When called from another apartment, the method
        /// starts a background STA thread that calls itself and joins it, so the caller blocks
        /// until the handlers finish. The same dispatch is used for the other events.
        /// </summary>
        void OnConnected(EventArgs e)
        {
            if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
            {
                ThreadStart start = delegate
				{
                    this.OnConnected(e);
                };
                Thread thread = new Thread(start);
                thread.Name = "Connected Event, Dispatch Loop";
                thread.IsBackground = true;
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            else
            {
                if (ConnectedHandler != null)
                {
                    ConnectedHandler(this, e);
                }
                return;
            }
        }

        void OnDeadConnectionDetected(EventArgs e)
        {
            if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
            {
                ThreadStart start = delegate
				{
                    this.OnDeadConnectionDetected(e);
                };
                Thread thread = new Thread(start);
                thread.Name = "Dead Connection Event, Dispatch Loop";
                thread.IsBackground = true;
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            else
            {
                if (DeadConnectionDetectedHandler != null)
                {
                    DeadConnectionDetectedHandler(this, e);
                }
                return;
            }
        }

        /// <summary>
        /// Acts only while ConnectionEstablished is true, and clears it under the lock before
        /// closing the channel, so later calls for the same connection return without doing
        /// anything. Errors from Monitor.Close that are NetworkLicenseExceptions or communication
        /// failures are swallowed; any other error propagates.
        /// </summary>
        private void OnLostConnection(EventArgs e)
        {
            if (this.ConnectionEstablished)
            {
                lock (this)
                {
                    SessionKey = null;
                    this.ConnectionEstablished = false;
                    try
                    {
                        this.Monitor.Close();
                    }
                    catch (NetworkLicenseException)
                    {
                    }
                    catch (Exception exception)
                    {
                        if (!Toolbox.IsCommunicationException(exception))
                        {
                            throw;
                        }
                    }
                }
                if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
                {
                    ThreadStart start = delegate
					{
                        this.OnLostConnection(e);
                    };
                    Thread thread = new Thread(start);
                    thread.Name = "Lost Connection Event, Dispatch Loop";
                    thread.IsBackground = true;
                    thread.SetApartmentState(ApartmentState.STA);
                    thread.Start();
                    thread.Join();
                }
                else
                {
                    if (LostConnectionHandler != null)
                    {
                        LostConnectionHandler(this, e);
                    }
                }
            }
        }

        /// <summary>
        /// Stops the heartbeat before notifying handlers. When this runs on the heartbeat thread
        /// itself, StopHeartbeat only sets StopRequested and returns, so the loop exits at its next
        /// check instead of deadlocking on its own exit.
        /// </summary>
        void OnLostLicense(NetworkLicenseClientEventArgs e)
        {
            this.StopHeartbeat(WaitTimeoutMilliseconds);
            if (Thread.CurrentThread.GetApartmentState() != ApartmentState.STA)
            {
                ThreadStart start = delegate
				{
                    this.OnLostLicense(e);
                };
                Thread thread = new Thread(start);
                thread.Name = "Lost License Event, Dispatch Loop";
                thread.IsBackground = true;
                thread.SetApartmentState(ApartmentState.STA);
                thread.Start();
                thread.Join();
            }
            else
            {
                if (LostLicenseHandler != null)
                {
                    LostLicenseHandler(this, e);
                }
                return;
            }
        }

        /// <summary>
        /// Server-pushed callback. The payload is decrypted with the current session key, and a
        /// null payload is ignored. HandleServerMessage accepts only Boot and throws
        /// NotSupportedException for any other command.
        /// </summary>
        public void OnMessage(byte[] encryptedMessage)
        {
            if (encryptedMessage != null)
            {
                NetworkLicenseMessage message = new NetworkLicenseMessage(encryptedMessage, SessionKey);
                this.HandleServerMessage(message);
            }
        }

        public void Connect(Uri uri)
        {
            this.Connect(uri, null);
        }

        /// <summary>
        /// Throws AlreadyConnected while IsConnected is true. The new channel is assigned to
        /// Monitor only after the server answers, so a failed attempt leaves the previous Monitor
        /// field unchanged.
        /// </summary>
        public void Connect(Uri uri, string username)
        {
            if (this.IsConnected)
            {
                throw new NetworkLicenseException("AlreadyConnected");
            }
            this.ServerAddress = uri;
            NetworkLicenseMonitorClient monitor = new NetworkLicenseMonitorClient(this, uri);
            NetworkLicenseMessage message = new NetworkLicenseMessage(NetworkLicenseCommand.Connect) {
                IsolationKey = this.IsolationKey,
                ProcessId = this.ProcessId
            };
            // RunAs carries the given username or, when it is null, the name ResolveUserName finds
            // for the current identity.
            message.Values.Add("RunAs", ResolveUserName(username));
            this.AttachTestCommand(message);
            if (this.Machine != null)
            {
                message.Machine = this.Machine;
            }
            // The client's public key and the exchange data both travel base64-encoded in the
            // Connect message. The server's public key comes back under the same PublicKeyIndex
            // key.
            byte[] exchangeData = DiffieHellmanKeyExchange.GenerateExchangeData();
            DiffieHellmanKeyExchange keyExchange = new DiffieHellmanKeyExchange(exchangeData);
            try
            {
                byte[] publicKey = keyExchange.GetPublicKey();
                message.Values.Add("PublicKeyIndex", Convert.ToBase64String(publicKey));
                message.Values.Add("ClientKeyIndex", Convert.ToBase64String(exchangeData));
                try
                {
                    message = monitor.Connect(message, 3);
                }
                catch (FaultException<NetworkLicenseServiceExceptionDetails> exception)
                {
                    throw new NetworkLicenseServiceException(exception.Detail);
                }
                catch (Exception exception)
                {
                    // On a communication failure the half-opened channel is closed and the failure
                    // is wrapped as ServerNotAvailable. A non-communication error from that Close
                    // propagates in its place.
                    if (Toolbox.IsCommunicationException(exception))
                    {
                        try
                        {
                            monitor.Close();
                        }
                        catch (Exception exception2)
                        {
                            if (!Toolbox.IsCommunicationException(exception2))
                            {
                                throw;
                            }
                        }
                        throw new NetworkLicenseServiceException(new NetworkLicenseServiceExceptionDetails("ServerNotAvailable", new object[0]), exception);
                    }
                    throw;
                }
                // Monitor is assigned before verification and the field checks, so CloseQuietly
                // below can find and close this channel if the reply is rejected.
                this.Monitor = monitor;
                this.Certificate.Verify(message);
                string serverKey = null;
                string heartbeatInterval = null;
                string deadConnectionTimeout = null;
                string maximumCheckoutLength = null;
                // The checks short-circuit, and all four values are required. If any is missing,
                // the client closes and throws InvalidServerResponse before any session key or
                // timing is stored.
                if (!message.Values.TryGetValue("PublicKeyIndex", out serverKey) || !message.Values.TryGetValue("HeartbeatIntervalIndex", out heartbeatInterval) || !message.Values.TryGetValue("DeadConnectionTimeoutIndex", out deadConnectionTimeout) || !message.Values.TryGetValue("MaximumCheckoutLengthIndex", out maximumCheckoutLength))
                {
                    this.CloseQuietly();
                    throw new NetworkLicenseException("InvalidServerResponse");
                }
                publicKey = Convert.FromBase64String(serverKey);
                this.SessionKey = keyExchange.DeriveSessionKey(publicKey);
                // The server sends the timings as TimeSpan text; for example, "00:00:30" parses to
                // a 30-second heartbeat interval.
                this.HeartbeatIntervalValue = TimeSpan.Parse(heartbeatInterval);
                this.DeadConnectionTimeoutValue = TimeSpan.Parse(deadConnectionTimeout);
                this.MaximumCheckoutLengthValue = TimeSpan.Parse(maximumCheckoutLength);
                // ConnectionEstablished is set only after the key and timings are stored, so
                // IsConnected never reports true for a half-configured session. The Connected
                // handlers run before Connect returns.
                this.ConnectSignal.Reset();
                this.ConnectionEstablished = true;
                this.OnConnected(EventArgs.Empty);
            }
            finally
            {
                // The key-exchange object is disposed on every path, including after a thrown
                // error, once the session key has been derived or the attempt has failed.
                if (keyExchange != null)
                {
                    ((IDisposable)keyExchange).Dispose();
                }
            }
        }

        /// <summary>
        /// Connects again to the last ServerAddress and then re-requests the license. Communication
        /// failures from either step are rethrown as NetworkLicenseException("ServerNotAvailable");
        /// other errors pass through unchanged.
        /// </summary>
        public void Reconnect()
        {
            try
            {
                this.Connect(this.ServerAddressValue);
                this.RequestUse();
            }
            catch (Exception exception)
            {
                if (Toolbox.IsCommunicationException(exception))
                {
                    throw new NetworkLicenseException("ServerNotAvailable", exception);
                }
                throw;
            }
        }

        /// <summary>
        /// Setting CloseRequested first makes a running heartbeat loop exit. Next the heartbeat and
        /// checkout timer are stopped, the license is released and Disconnect is sent (skipped if
        /// the session is gone), and the channel is closed. The finally block always clears the
        /// session fields and sets ConnectSignal.
        /// </summary>
        public void Close()
        {
            lock (this)
            {
                if (this.CloseRequested.WaitOne(0, false))
                {
                    this.ConnectSignal.WaitOne(WaitTimeoutMilliseconds, false);
                }
                this.CloseRequested.Set();
                try
                {
                    this.StopHeartbeat(WaitTimeoutMilliseconds);
                    this.StopCheckoutTimer();
                    if (this.Monitor == null)
                    {
                        // Returning here still runs the finally block but skips the
                        // OnLostConnection and RevokeLicense calls after the lock. A client that
                        // never connected therefore raises no events on Close.
                        return;
                    }
                    if (this.Monitor.State == CommunicationState.Opened)
                    {
                        try
                        {
                            // ReleaseUse is attempted only while a license is held and a session
                            // key exists. NetworkLicenseExceptions and communication failures from
                            // it or from Disconnect are swallowed so the channel still gets
                            // closed.
                            if (this.LicenseHeld && (this.SessionKey != null))
                            {
                                this.ReleaseUse();
                            }
                            if (this.SessionKey != null)
                            {
                                this.SendCommand(NetworkLicenseCommand.Disconnect, true);
                            }
                        }
                        catch (NetworkLicenseException)
                        {
                        }
                        catch (Exception exception)
                        {
                            if (!Toolbox.IsCommunicationException(exception))
                            {
                                throw;
                            }
                        }
                        try
                        {
                            this.Monitor.Close();
                        }
                        catch (NetworkLicenseException)
                        {
                        }
                        catch (Exception exception2)
                        {
                            if (!Toolbox.IsCommunicationException(exception2))
                            {
                                throw;
                            }
                        }
                    }
                }
                finally
                {
                    this.ConnectionEstablished = false;
                    this.Monitor = null;
                    this.SessionKey = null;
                    this.CloseRequested.Reset();
                    this.ConnectSignal.Set();
                }
            }
            // These run outside the lock. RevokeLicense raises LostLicense only if a license is
            // still held; after a successful ReleaseUse above, the license was already revoked
            // with LicenseReleased, so no second event follows.
            this.OnLostConnection(EventArgs.Empty);
            this.RevokeLicense("UnableToMaintainConnection");
        }

        /// <summary>
        /// On a Success reply, this records the license, the checkout end and the grace flag, then
        /// starts the heartbeat. StartHeartbeat does nothing if a loop is already running. A
        /// non-Success reply throws with the server's Reason, or with RequestUseFailed when the
        /// server gave none.
        /// </summary>
        public void RequestUse()
        {
            this.EnsureConnected();
            NetworkLicenseMessage request = new NetworkLicenseMessage(NetworkLicenseCommand.RequestUse);
            NetworkLicenseMessage source = this.SendMessage(request, false);
            if (source == null)
            {
                throw new NetworkLicenseException("NoResponseFromServer");
            }
            if (source.Command != NetworkLicenseCommand.Success)
            {
                throw new NetworkLicenseException(source.Reason ?? "RequestUseFailed");
            }
            this.HasLicense = true;
            this.SetCheckedOutUntil(source.GetValue<DateTime>("CheckedOutUntilIndex", DateTime.MinValue));
            this.GraceLicense = source.GetValue<bool>("GraceFlagIndex", false);
            this.StartHeartbeat();
        }

        /// <summary>
        /// Returns false on no reply. For a reply other than ReleaseConfirm, it hands the reply to
        /// HandleServerMessage and returns false; there, Boot revokes and closes, and anything else
        /// throws. On ReleaseConfirm, the confirmation is sent back to the server, the heartbeat is
        /// stopped, and LostLicense is raised with LicenseReleased.
        /// </summary>
        public bool ReleaseUse()
        {
            this.EnsureConnected();
            NetworkLicenseMessage source = this.SendCommand(NetworkLicenseCommand.ReleaseUse);
            if (source == null)
            {
                return false;
            }
            if (source.Command != NetworkLicenseCommand.ReleaseConfirm)
            {
                this.HandleServerMessage(source);
                return false;
            }
            this.SendMessage(source, false);
            this.StopHeartbeat(WaitTimeoutMilliseconds);
            this.RevokeLicense("LicenseReleased");
            return true;
        }

        /// <summary>
        /// Takes a license first if none is held; any failure there becomes
        /// LicenseNeededForCheckout. The requested end is converted to UTC and must not be in the
        /// past. The server's reply sets the end that is actually used, and that value, not the
        /// requested one, is returned and drives the expiry timer.
        /// </summary>
        public DateTime Checkout(DateTime checkOutUntil, string reason)
        {
            this.EnsureConnected();
            if (!this.HasLicense)
            {
                try
                {
                    this.RequestUse();
                }
                catch (Exception exception)
                {
                    throw new NetworkLicenseException("LicenseNeededForCheckout", exception);
                }
            }
            checkOutUntil = checkOutUntil.ToUniversalTime();
            if (checkOutUntil < DateTime.UtcNow)
            {
                throw new NetworkLicenseException("CheckoutTimeMustBeFuture");
            }
            NetworkLicenseMessage message = new NetworkLicenseMessage(NetworkLicenseCommand.Checkout);
            message.Values.Add("CheckedOutUntilIndex", checkOutUntil.ToString("DateTimeFormat"));
            message.Values.Add("ReasonIndex", reason);
            message = this.SendMessage(message, false);
            if ((message == null) || (message.Command == NetworkLicenseCommand.Failure))
            {
                throw new NetworkLicenseException("CheckoutFailed");
            }
            checkOutUntil = message.GetValue<DateTime>("CheckedOutUntilIndex", DateTime.MinValue);
            this.SetCheckedOutUntil(checkOutUntil);
            this.ScheduleCheckoutTimer();
            return checkOutUntil;
        }

        /// <summary>
        /// A checkout must be on record, meaning CheckedOutUntil is not MinValue, or this throws
        /// CheckinBeforeCheckout. On success the end is set back to MinValue, which stops the
        /// checkout timer.
        /// </summary>
        public void Checkin()
        {
            this.EnsureConnected();
            if (!this.HasLicense)
            {
                try
                {
                    this.ReleaseUse();
                }
                catch (Exception exception)
                {
                    throw new NetworkLicenseException("LicenseNeededForCheckout", exception);
                }
            }
            if (this.CheckedOutUntil == DateTime.MinValue)
            {
                throw new NetworkLicenseException("CheckinBeforeCheckout");
            }
            NetworkLicenseMessage message = new NetworkLicenseMessage(NetworkLicenseCommand.Checkin);
            message = this.SendMessage(message, false);
            if ((message == null) || (message.Command == NetworkLicenseCommand.Failure))
            {
                throw new NetworkLicenseException("CheckinFailed");
            }
            this.SetCheckedOutUntil(DateTime.MinValue);
        }

        /// <summary>
        /// A non-null name, including an empty one, is returned unchanged. For null, the Windows
        /// identity name is used, or the thread principal's name when GetCurrent returns null. Any
        /// exception leaves the result null.
        /// </summary>
        static string ResolveUserName(string userName)
        {
            if (userName == null)
            {
                try
                {
                    WindowsIdentity identity = WindowsIdentity.GetCurrent();
                    userName = (identity == null) ? Thread.CurrentPrincipal.Identity.Name : identity.Name;
                }
                catch
                {
                }
            }
            return userName;
        }

        /// <summary>
        /// Makes one reconnect attempt, which also re-requests the license. If the client is still
        /// not connected afterward, it throws NoConnectionToServer; errors from Reconnect itself
        /// propagate.
        /// </summary>
        void EnsureConnected()
        {
            if (!this.IsConnected)
            {
                this.Reconnect();
            }
            if (!this.IsConnected)
            {
                throw new NetworkLicenseException("NoConnectionToServer");
            }
        }

        /// <summary>
        /// Takes object so that any value can be passed, and input that is not a
        /// NetworkLicenseMessage is ignored. TrySetApartmentState's result is not checked, so the
        /// thread may keep its current apartment. A Boot message revokes the license with the
        /// server's reason and then closes the client.
        /// </summary>
        void HandleServerMessage(object state)
        {
            NetworkLicenseMessage message = state as NetworkLicenseMessage;
            if (message != null)
            {
                Thread currentThread = Thread.CurrentThread;
                if (currentThread.GetApartmentState() != ApartmentState.STA)
                {
                    currentThread.TrySetApartmentState(ApartmentState.STA);
                }
                NetworkLicenseCommand command = message.Command;
                if (command != NetworkLicenseCommand.Boot)
                {
                    throw new NotSupportedException(string.Format("UnexpectedFromServer", message.Command));
                }
                this.RevokeLicense("ClientBooted", message.Reason);
                this.Close();
            }
        }

        /// <summary>
        /// One heartbeat per interval until stopped, closed or dead. A Success reply keeps the
        /// license and refreshes the grace flag. Any other reply revokes the license, and because
        /// of the StopHeartbeat call in OnLostLicense, the loop then exits at its next check.
        /// Service exceptions and ServerNotAvailable errors are swallowed so the loop retries; any
        /// other NetworkLicenseException ends the thread.
        /// </summary>
        void HeartbeatLoop()
        {
            this.RunningGate.Reset();
            try
            {
                // The timings are truncated to whole milliseconds; for example, a 30-second
                // interval becomes 30000 and a 15-minute timeout becomes 900000.
                TimeoutWrapper intervalTimer = new TimeoutWrapper((int) this.HeartbeatInterval.TotalMilliseconds, false);
                this.DeadConnectionTimer = new TimeoutWrapper((int) this.DeadConnectionTimeout.TotalMilliseconds, false);
                while ((!this.StopRequested && !this.CloseRequested.WaitOne(0, false)))
                {
                    try
                    {
                        NetworkLicenseMessage response;
                        this.LastHeartbeat = DateTime.Now;
                        response = this.SendCommand(NetworkLicenseCommand.Heartbeat);
                        this.DeadConnectionTimer.Restart();
                        if (response.Command == NetworkLicenseCommand.Success)
                        {
                            this.HasLicense = true;
                            this.GraceLicense = response.GetValue<bool>("GraceFlagIndex", false);
                        }
                        else
                        {
                            this.RevokeLicense("HeartbeatFailed");
                        }
                    }
                    catch (NetworkLicenseServiceException)
                    {
                    }
                    catch (NetworkLicenseException exception)
                    {
                        if (!"ServerNotAvailable".Equals(exception.ErrorId))
                        {
                            throw;
                        }
                    }
                    if (this.StopRequested || this.CloseRequested.WaitOne(0, false))
                    {
                        break;
                    }
                    // While sends keep failing, the dead timer is never restarted. With a
                    // 15-minute timeout, the loop gives up 15 minutes after the last send that did
                    // not throw. The license is revoked only if no offline checkout still covers
                    // the present. RunningGate is set first, so IsRunning already reports false
                    // while the DeadConnectionDetected handlers run.
                    if (this.DeadConnectionTimer.IsExpired)
                    {
                        this.RunningGate.Set();
                        if (this.CheckedOutUntil <= DateTime.UtcNow)
                        {
                            this.RevokeLicense("NoConnectionToServer");
                        }
                        this.OnDeadConnectionDetected(EventArgs.Empty);
                        break;
                    }
                    // Waits in 100 ms slices until the interval passes or the dead timer expires.
                    // Returning early on a close or stop still runs the finally block.
                    intervalTimer.Restart();
                    while ((!intervalTimer.IsExpired && !this.DeadConnectionTimer.IsExpired))
                    {
                        if (this.CloseRequested.WaitOne(100, false) || this.StopRequested)
                        {
                            return;
                        }
                    }
                }
            }
            finally
            {
                this.HeartbeatThread = null;
                this.RunningGate.Set();
            }
        }

        void RevokeLicense(string errorId)
        {
            this.RevokeLicense(errorId, null);
        }

        /// <summary>
        /// HasLicense is cleared unconditionally, but LostLicense fires only on a change from held
        /// to not held, so repeated revocations raise at most one event per license.
        /// </summary>
        void RevokeLicense(string errorId, string reason)
        {
            bool hasLicense = this.HasLicense;
            this.HasLicense = false;
            if (hasLicense)
            {
                this.OnLostLicense(new NetworkLicenseClientEventArgs(errorId, reason));
            }
        }

        /// <summary>
        /// Runs under lock(this) so that requests and their replies do not interleave. A closed
        /// channel or missing key either returns null (when skipIfDisconnected is true), reconnects
        /// (which replaces Monitor and SessionKey before the send below), or throws
        /// ServerNotAvailable when auto-reconnect is off. A null reply from the server makes the
        /// method return null.
        /// </summary>
        NetworkLicenseMessage SendMessage(NetworkLicenseMessage message, bool skipIfDisconnected)
        {
            if (message == null)
            {
                throw new ArgumentNullException("MessageToServerCannotBeNull");
            }
            if (this.Monitor == null)
            {
                throw new NetworkLicenseException("NoConnectionToServer");
            }
            lock (this)
            {
                try
                {
                    byte[] encryptedResponse;
                    this.AttachTestCommand(message);
                    if ((this.Monitor.State != CommunicationState.Opened) || (this.SessionKey == null))
                    {
                        if (skipIfDisconnected)
                        {
                            return null;
                        }
                        if (!this.AutoReconnectDisabled)
                        {
                            this.Reconnect();
                        }
                        else
                        {
                            throw new NetworkLicenseException("ServerNotAvailable");
                        }
                    }
                    message.ProcessId = this.ProcessId;
                    if (this.Machine != null)
                    {
                        message.Machine = this.Machine;
                    }
                    encryptedResponse = this.Monitor.HandleMessage(message.ToEncryptedArray(this.SessionKey));
                    if (encryptedResponse != null)
                    {
                        NetworkLicenseMessage response = new NetworkLicenseMessage(encryptedResponse, this.SessionKey);
                        // The decrypted reply must carry the same RequestId as the request.
                        // Otherwise this throws ResponseDidNotComeFromServer and LastResponse
                        // stays unchanged.
                        if (!response.RequestId.Equals(message.RequestId))
                        {
                            throw new NetworkLicenseException("ResponseDidNotComeFromServer");
                        }
                        this.LastResponseValue = response;
                        return response;
                    }
                }
                catch (NetworkLicenseServiceException exception)
                {
                    // A service error that reports ServerNotAvailable also tears down the
                    // connection before it is rethrown. The catch below rethrows
                    // NetworkLicenseExceptions unwrapped.
                    if ("ServerNotAvailable".Equals(exception.ServiceErrorId))
                    {
                        this.OnLostConnection(EventArgs.Empty);
                    }
                    throw;
                }
                catch (NetworkLicenseException)
                {
                    throw;
                }
                catch (FaultException<NetworkLicenseServiceExceptionDetails> exception2)
                {
                    throw new NetworkLicenseServiceException(exception2.Detail);
                }
                catch (Exception exception3)
                {
                    // A communication failure drops the connection through OnLostConnection and
                    // surfaces as a ServerNotAvailable service exception that wraps the original
                    // error.
                    if (Toolbox.IsCommunicationException(exception3))
                    {
                        this.OnLostConnection(EventArgs.Empty);
                        throw new NetworkLicenseServiceException(new NetworkLicenseServiceExceptionDetails("ServerNotAvailable", new object[0]), exception3);
                    }
                    throw;
                }
            }
            return null;
        }

        NetworkLicenseMessage SendCommand(NetworkLicenseCommand command)
        {
            return this.SendCommand(command, false);
        }

        NetworkLicenseMessage SendCommand(NetworkLicenseCommand command, bool skipIfDisconnected)
        {
            return this.SendMessage(new NetworkLicenseMessage(command), skipIfDisconnected);
        }

        /// <summary>
        /// One-shot: the test command goes on only the first message sent after it is set, then it
        /// is cleared.
        /// </summary>
        void AttachTestCommand(NetworkLicenseMessage message)
        {
            if (this.TestCommandValue != null)
            {
                message.Values.Add("TestCommand", this.TestCommand);
                this.TestCommand = null;
            }
        }

        /// <summary>
        /// The timer is one-shot (AutoReset is false), so while the checkout is still in the future
        /// it has to be re-enabled after each firing. Once the checkout has passed, a connected
        /// client just clears it and keeps its license through the heartbeat; a disconnected client
        /// loses the license with ServerNotAvailable.
        /// </summary>
        void CheckCheckoutExpiry()
        {
            if (this.CheckedOutUntil > DateTime.UtcNow)
            {
                this.CheckoutTimer.Enabled = true;
            }
            else if (this.IsConnected)
            {
                this.SetCheckedOutUntil(DateTime.MinValue);
            }
            else
            {
                this.RevokeLicense("ServerNotAvailable");
            }
        }

        /// <summary>
        /// A checkout already in the past is handled at once by CheckCheckoutExpiry. Otherwise any
        /// old timer is disposed and a new one-shot timer is armed for the remaining time, capped
        /// at 86400 ms. For example, 50 seconds left gives 50000 ms, while 10 minutes left (600000
        /// ms) gives 86400 ms, and CheckCheckoutExpiry then re-arms it at each firing until the end
        /// passes.
        /// </summary>
        void ScheduleCheckoutTimer()
        {
            DateTime now = DateTime.UtcNow;
            if (now > this.CheckedOutUntil)
            {
                this.CheckCheckoutExpiry();
            }
            else
            {
                if (this.CheckoutTimer != null)
                {
                    this.CheckoutTimer.Dispose();
                }
                TimeSpan remaining = this.CheckedOutUntil - now;
                this.CheckoutTimer = new System.Timers.Timer(Math.Min(remaining.TotalMilliseconds, 86400.0));
                this.CheckoutTimer.AutoReset = false;
                this.CheckoutTimer.Elapsed += new ElapsedEventHandler(this.OnCheckoutTimerElapsed);
                this.CheckoutTimer.Enabled = true;
            }
        }

        /// <summary>
        /// Starts a thread only when RunningGate shows no loop running. The thread is a background
        /// thread, so it does not keep the process alive, runs below normal priority, and uses an
        /// STA apartment like the event dispatch threads.
        /// </summary>
        void StartHeartbeat()
        {
            if (this.RunningGate.WaitOne(0, false))
            {
                this.StopRequested = false;
                Thread thread = new Thread(new ThreadStart(this.HeartbeatLoop));
                thread.IsBackground = true;
                thread.Priority = ThreadPriority.BelowNormal;
                thread.SetApartmentState(ApartmentState.STA);
                this.HeartbeatThread = thread;
                thread.Start();
            }
        }

        /// <summary>
        /// Acts only on an enabled timer. A disabled timer is left in place for
        /// ScheduleCheckoutTimer or Dispose to release.
        /// </summary>
        void StopCheckoutTimer()
        {
            if ((this.CheckoutTimer != null) && this.CheckoutTimer.Enabled)
            {
                this.CheckoutTimer.Enabled = false;
                this.CheckoutTimer.Dispose();
                this.CheckoutTimer = null;
            }
        }

        /// <summary>
        /// Does nothing when no loop is running. On the heartbeat thread itself, it only sets
        /// StopRequested, because waiting for its own exit would block forever. Elsewhere, it waits
        /// up to the timeout for the loop to set RunningGate, and if the loop does not finish in
        /// that time, it aborts the thread.
        /// </summary>
        void StopHeartbeat(int timeout)
        {
            if (!this.RunningGate.WaitOne(0, false))
            {
                this.StopRequested = true;
                if (Thread.CurrentThread == this.HeartbeatThread)
                {
                    return;
                }
                if (!this.RunningGate.WaitOne(timeout, false))
                {
                    Thread thread = this.HeartbeatThread;
                    if (thread != null)
                    {
                        thread.Abort();
                    }
                }
                this.HeartbeatThread = null;
            }
        }

        /// <summary>
        /// MinValue cancels the expiry timer. Any other value schedules the timer for that UTC end.
        /// </summary>
        void SetCheckedOutUntil(DateTime checkedOutUntil)
        {
            this.CheckedOutUntil = checkedOutUntil;
            if (this.CheckedOutUntil != DateTime.MinValue)
            {
                this.ScheduleCheckoutTimer();
            }
            else
            {
                this.StopCheckoutTimer();
            }
        }

        /// <summary>
        /// Swallows communication failures from Close but lets other errors through. Connect calls
        /// it before throwing InvalidServerResponse.
        /// </summary>
        void CloseQuietly()
        {
            try
            {
                this.Close();
            }
            catch (Exception exception)
            {
                if (!Toolbox.IsCommunicationException(exception))
                {
                    throw;
                }
            }
        }

        void OnCheckoutTimerElapsed(object sender, ElapsedEventArgs e)
        {
            this.CheckCheckoutExpiry();
        }
    }
}
