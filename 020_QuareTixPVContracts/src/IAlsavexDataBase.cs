using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B24 RID: 2852
    public interface IAlsavexDataBase
    {
        // Token: 0x06006F83 RID: 28547
        DateTime GetLastUpdateDate();

        // Token: 0x06006F84 RID: 28548
        bool Import(string FileName, bool includeUserDS, AlsavexUpdateEventHandler alsavex_UpdateEventHandler, IDBVersionChecker iDBVersionChecker);
    }
}
