using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ABE RID: 2750
    public interface ICountry : IComparable<ICountry>
    {
        // Token: 0x170010D2 RID: 4306
        // (get) Token: 0x06006C04 RID: 27652
        // (set) Token: 0x06006C03 RID: 27651
        Guid ID { get; set; }

        // Token: 0x170010D4 RID: 4308
        // (get) Token: 0x06006C06 RID: 27654
        // (set) Token: 0x06006C05 RID: 27653
        string IsoCode { get; set; }

        // Token: 0x170010D6 RID: 4310
        // (get) Token: 0x06006C08 RID: 27656
        // (set) Token: 0x06006C07 RID: 27655
        string IsoCode2 { get; set; }

        // Token: 0x170010D8 RID: 4312
        // (get) Token: 0x06006C0A RID: 27658
        // (set) Token: 0x06006C09 RID: 27657
        string Name { get; set; }
    }
}
