/*
 * WebClient that uses the system proxy with the current user's default credentials and applies a
 * timeout to each request it creates, 10 seconds unless TimeOut is changed.
 */
using System;
using System.Net;

namespace QuareTix.MeteoSynModul
{
    public class ProxyfiedWebclient : WebClient
    {
        /// <summary>
        /// Stelt die Dauer, in Millisekunden, nach welcher der Request unterbrochen wird.
        /// </summary>
        public int TimeOut { get; set; }

        public ProxyfiedWebclient()
        {
            UseSysProxy();
            TimeOut = 10000;
        }

        protected override WebRequest GetWebRequest(Uri address)
        {
            WebRequest request = base.GetWebRequest(address);
            if (request != null)
            {
                // TimeOut is read as each request is created, so a change affects only later
                // requests.
                request.Timeout = TimeOut;
            }
            return request;
        }
        private void UseSysProxy()
        {
            // Setting Expect100Continue on ServicePointManager affects all later requests in the
            // process, not only this client's.
            ServicePointManager.Expect100Continue = false;
            IWebProxy systemWebProxy = WebRequest.GetSystemWebProxy();
            UseDefaultCredentials = true;
            Proxy = systemWebProxy;
            Proxy.Credentials = CredentialCache.DefaultCredentials;
        }
    }
}
