// Stand-in for the CRM web service that the menu extension (008) calls (see CrmStandIn).
// Usage: mono CrmWebService.exe [prefix] [customers file]; defaults http://localhost:8731/ and
// customers.xml beside the program. Runs until Ctrl+C.
using System;
using System.IO;
using System.Threading;

namespace CrmWebService
{
    internal static class Program
    {
        private static void Main(string[] args)
        {
            var prefix = args.Length > 0 ? args[0] : "http://localhost:8731/";
            var customers = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "customers.xml");
            var stop = new ManualResetEvent(false);
            Console.CancelKeyPress += (sender, e) => { e.Cancel = true; stop.Set(); };
            using (new CrmStandIn(prefix, customers))
            {
                Console.WriteLine("CRM stand-in serving {0} from {1}", prefix, customers);
                stop.WaitOne();
            }
        }
    }
}
