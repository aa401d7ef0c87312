using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AA8 RID: 2728
    public interface ICellType
    {
        // Token: 0x170010B9 RID: 4281
        // (get) Token: 0x06006BD9 RID: 27609
        // (set) Token: 0x06006BD8 RID: 27608
        Guid ID { get; set; }

        // Token: 0x170010BB RID: 4283
        // (get) Token: 0x06006BDB RID: 27611
        // (set) Token: 0x06006BDA RID: 27610
        string Name { get; set; }

        // Token: 0x170010BD RID: 4285
        // (get) Token: 0x06006BDD RID: 27613
        // (set) Token: 0x06006BDC RID: 27612
        int Position { get; set; }
    }
}
