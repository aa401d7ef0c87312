using System.Runtime.InteropServices;

namespace QuareTix.Database.Entity
{
    /// <summary>
    /// One standard product changed by a database update, as Updater lists it for COM callers.
    /// </summary>
    [ComVisible(true)]
    public class ComponentUpdateInfo
    {
        public string Name { get; set; }
        public string CompanyName { get; set; }
        public string ProductType { get; set; }
    }
}
