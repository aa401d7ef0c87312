using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ADB RID: 2779
    public interface IDBUpdateProgress
    {
        // Token: 0x17001163 RID: 4451
        // (get) Token: 0x06006D45 RID: 27973
        // (set) Token: 0x06006D46 RID: 27974
        bool IsDialogVisible { get; set; }

        // Token: 0x06006D47 RID: 27975
        void AddUpdateInfos(List<string> list);

        // Token: 0x06006D48 RID: 27976
        void UpdateTerminated();

        // Token: 0x06006D49 RID: 27977
        void _ShowDialog();
    }
}
