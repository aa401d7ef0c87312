/*
 * Carries text messages through .NET events; AlsavexEventArgs copies the list it is given, while
 * AlsavexUpdateEventArgs also pairs messages with company, product and product-type ids and an
 * IsUserDefined flag.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts {
	public class AlsavexEventArgs : EventArgs {
		public List<string> Messages { get; set; }

		/// <summary>
		/// Constructor
		/// </summary>
        /// <param name="messages">List messages</param>
		public AlsavexEventArgs(List<string> messages) {
			// defensive copy
			Messages = new List<string>();
			// AddRange throws ArgumentNullException on a null list; copying keeps the caller's
			// later changes out of these args.
			Messages.AddRange(messages);
		}

        /// <summary>
        /// ToString
        /// </summary>
        /// <returns>String</returns>
		public override string ToString() {
			return string.Join("\n", Messages.ToArray());
		}
	}

	public class AlsavexUpdateEventArgs : EventArgs {
		public Guid CompanyID { get; set; }
		public List<string> Messages { get; set; }
		public Guid ProductID { get; set; }
		public Guid ProductTypeID { get; set; }
		public bool IsUserDefined { get; set; }
	}
}
