/*
 * Checks whether the map server answers by downloading the connection URL built from the MapUrl
 * setting. The server counts as reachable only when the response text contains "success"; any
 * exception, including a timeout from the client, yields false. The async variant runs the same
 * check without blocking and disposes the client in finally.
 */
using System;
using System.Threading.Tasks;

namespace QuareTix.MeteoSynModul
{
    public class WebHelper
    {
        private static string TestUrl
        {
            // Appended directly to MapUrl without adding a separator.
            get { return Properties.Settings.Default.MapUrl + "connection"; }
        }

        public bool MapServerIsReachable()
        {
            using (var client = new ProxyfiedWebclient())
            {
                try
                {
                    string resultFromServer = client.DownloadString(TestUrl);
                    return resultFromServer.Contains("success");
                }
                catch (Exception)
                {
                    return false;
                }
            }
        }

        public async Task<bool> MapServerIsReachableAsync()
        {
            // This client is disposed once the request ends, as in the synchronous version.
            var client = new ProxyfiedWebclient(); 
            try
            {
                string resultFromServer = await client.DownloadStringTaskAsync(new Uri(TestUrl));
                return resultFromServer.Contains("success");
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                client.Dispose();
            }
        }
    }
}
