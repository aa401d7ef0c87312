/*
 * Provides a WebClient that sends requests through the system proxy with the current user's
 * default credentials, and applies a per-request timeout.
 */
using System;
using System.Net;

namespace QuareTix.Common.Helper
{
    public class ProxyfiedWebClient : WebClient {
        public ProxyfiedWebClient() : base() {
            // TimeOut is in milliseconds, so this is 10 seconds. GetWebRequest reads it again for
            // each new request.
            TimeOut = 10000;
            UseSysProxy();
        }
        public int TimeOut { get; set; }

        protected override WebRequest GetWebRequest(Uri address) {
            WebRequest request = base.GetWebRequest(address);
            if (request != null) {
                request.Timeout = TimeOut;
            }
            return request;
        }

        private void UseSysProxy()
        {
            UseDefaultCredentials = true;
            IWebProxy systemProxy = WebRequest.GetSystemWebProxy();
            Proxy = systemProxy;
            Proxy.Credentials = CredentialCache.DefaultCredentials;
        }
    }
}
