/*
 * Carries the error id and reason that NetworkLicenseClient passes to LostLicense handlers, plus a
 * Handled flag that subscribers can set.
 */
namespace ZaltaVex.Licensing.Nlm.v5
{
    using ZaltaVex.Licensing.v5;
    using System;

    public class NetworkLicenseClientEventArgs : EventArgs
    {
        internal string ErrorIdValue;
        internal bool HandledFlag;
        internal string ReasonValue;

        /// <summary>
        /// The error id is required because, when no reason is given, it is the key used to look up
        /// the reason text through SR.GetString.
        /// </summary>
        public NetworkLicenseClientEventArgs(string errorId, string reason)
        {
            if (errorId == null)
            {
				throw new ArgumentNullException("ErrorIdCannotBeNull");
            }
            this.ErrorIdValue = errorId;
            this.ReasonValue = reason ?? SR.GetString(errorId, new object[0]);
        }

        public string ErrorId
        {
            get
            {
                return this.ErrorIdValue;
            }
            private set
            {
                this.ErrorIdValue = value;
            }
        }

        public bool Handled
        {
            get
            {
                return this.HandledFlag;
            }
            set
            {
                this.HandledFlag = value;
            }
        }

        public string Reason
        {
            get
            {
                return this.ReasonValue;
            }
            private set
            {
                this.ReasonValue = value;
            }
        }
    }
}
