using System;
using System.Collections.Generic;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD8 RID: 2776
    public interface IDBInvGridConEditView
    {
        // Token: 0x17001101 RID: 4353
        // (set) Token: 0x06006C61 RID: 27745
        float Aenderung_des_WR_eta_Eingangsspannung { set; }

        // Token: 0x17001102 RID: 4354
        // (set) Token: 0x06006C64 RID: 27748
        int AnzahlMPPTracker { set; }

        // Token: 0x17001103 RID: 4355
        // (set) Token: 0x06006C67 RID: 27751
        float AnzahlPhasen { set; }

        // Token: 0x17001104 RID: 4356
        // (set) Token: 0x06006C6A RID: 27754
        int Anzahl_Einspeisephasen { set; }

        // Token: 0x17001105 RID: 4357
        // (set) Token: 0x06006C6D RID: 27757
        Guid Company { set; }

        // Token: 0x17001106 RID: 4358
        // (set) Token: 0x06006C70 RID: 27760
        string Description { set; }

        // Token: 0x17001107 RID: 4359
        // (set) Token: 0x06006C73 RID: 27763
        float Einspeisung_ab_kw { set; }

        // Token: 0x17001108 RID: 4360
        // (set) Token: 0x06006C76 RID: 27766
        float Eta_MPP_100 { set; }

        // Token: 0x17001109 RID: 4361
        // (set) Token: 0x06006C79 RID: 27769
        float Eta_MPP_20 { set; }

        // Token: 0x1700110A RID: 4362
        // (set) Token: 0x06006C7C RID: 27772
        float EuropWirkungsGrad { set; }

        // Token: 0x1700110B RID: 4363
        // (set) Token: 0x06006C7F RID: 27775
        bool IsReadonly { set; }

        // Token: 0x1700110C RID: 4364
        // (set) Token: 0x06006C82 RID: 27778
        System.Data.DataTable KennlinieTable { set; }

        // Token: 0x1700110D RID: 4365
        // (set) Token: 0x06006C85 RID: 27781
        System.Data.DataTable KennlinieTableGrafic { set; }

        // Token: 0x1700110E RID: 4366
        // (set) Token: 0x06006C88 RID: 27784
        float MaxEingangsSpannung { set; }

        // Token: 0x1700110F RID: 4367
        // (set) Token: 0x06006C8A RID: 27786
        float MaxLeistung_AC { set; }

        // Token: 0x17001110 RID: 4368
        // (set) Token: 0x06006C8C RID: 27788
        float MaxStrom_DC { set; }

        // Token: 0x17001111 RID: 4369
        // (set) Token: 0x06006C8E RID: 27790
        float Max_DC_Leistung { set; }

        // Token: 0x17001112 RID: 4370
        // (set) Token: 0x06006C90 RID: 27792
        float Maximale_Leistung_pro_Mpp { set; }

        // Token: 0x17001113 RID: 4371
        // (set) Token: 0x06006C92 RID: 27794
        float Maximaler_Strom_pro_Mpp { set; }

        // Token: 0x17001114 RID: 4372
        // (set) Token: 0x06006C94 RID: 27796
        float MinMPPSpannung { set; }

        // Token: 0x17001115 RID: 4373
        // (set) Token: 0x06006C96 RID: 27798
        float Nachtverbrauch { set; }

        // Token: 0x17001116 RID: 4374
        // (set) Token: 0x06006C98 RID: 27800
        float NennLeistung_AC { set; }

        // Token: 0x17001117 RID: 4375
        // (set) Token: 0x06006C9A RID: 27802
        float NennLeistung_DC { set; }

        // Token: 0x17001118 RID: 4376
        // (set) Token: 0x06006C9C RID: 27804
        float Nenspannung_DC { set; }

        // Token: 0x17001119 RID: 4377
        // (set) Token: 0x06006C9E RID: 27806
        int NetzAnschluss { set; }

        // Token: 0x1700111A RID: 4378
        // (get) Token: 0x06006CA6 RID: 27814
        // (set) Token: 0x06006CA5 RID: 27813
        AlsavexShowHelp OnShowHelp { get; set; }

        // Token: 0x1700111B RID: 4379
        // (set) Token: 0x06006CA8 RID: 27816
        System.Data.DataTable SetAllCompanies { set; }

        // Token: 0x1700111C RID: 4380
        // (set) Token: 0x06006CAA RID: 27818
        System.Data.DataTable SetNetzanschluss { set; }

        // Token: 0x1700111D RID: 4381
        // (set) Token: 0x06006CAC RID: 27820
        float StandByVerbrauch { set; }

        // Token: 0x1700111E RID: 4382
        // (set) Token: 0x06006CAE RID: 27822
        bool Trafolos { set; }

        // Token: 0x1700111F RID: 4383
        // (set) Token: 0x06006CB0 RID: 27824
        float UmppMax { set; }

        // Token: 0x17001120 RID: 4384
        // (set) Token: 0x06006CB2 RID: 27826
        float UmppMin { set; }

        // Token: 0x06006CB3 RID: 27827
        void CloseView();

        // Token: 0x06006CB4 RID: 27828
        void SetBinding(string controlTag, ProductFieldInfo productFieldInfo);

        // Token: 0x06006CB5 RID: 27829
        void SetInputState();

        // Token: 0x06006CB6 RID: 27830
        void ShowError(Dictionary<string, string> errorList);
    }
}
