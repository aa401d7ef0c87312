namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ADC RID: 2780
    public interface IDBVersionChecker
    {
        // Token: 0x17001164 RID: 4452
        // (get) Token: 0x06006D4C RID: 27980
        // (set) Token: 0x06006D4B RID: 27979
        double Version { get; set; }

        // Token: 0x06006D4D RID: 27981
        bool DbHasAllowedVersion(string fileName);
    }
}
