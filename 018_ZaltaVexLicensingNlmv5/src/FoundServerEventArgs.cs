using System;

namespace ZaltaVex.Licensing.Nlm.v5 {
	/// <summary>
	/// Represents event args for a FoundServer event.
	/// </summary>
	public class FoundServerEventArgs : EventArgs {
		internal Uri serverUri;

        /// <summary>
        /// Initializes a new instance of the <see cref="FoundServerEventArgs"/> class.
        /// </summary>
        public FoundServerEventArgs() { }

        /// <summary>
        /// Initializes a new instance of the <see cref="FoundServerEventArgs"/> class.
        /// </summary>
        /// <param name="server">The server.</param>
		public FoundServerEventArgs(Uri server) {
			this.serverUri = server;
		}

        /// <summary>
        /// Gets the server that was found.
        /// </summary>
        /// <value>The server.</value>
		public Uri Server {
			get { return serverUri; }
			private set { serverUri = value; }
		}
	}
}
