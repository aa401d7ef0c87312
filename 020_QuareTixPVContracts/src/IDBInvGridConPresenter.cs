using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD9 RID: 2777
    public interface IDBInvGridConPresenter
    {
        // Token: 0x17001121 RID: 4385
        // (set) Token: 0x06006CB8 RID: 27832
        float Aenderung_des_WR_eta_Eingangsspannung { set; }

        // Token: 0x17001122 RID: 4386
        // (set) Token: 0x06006CBA RID: 27834
        int AnzahlMPPTracker { set; }

        // Token: 0x17001123 RID: 4387
        // (set) Token: 0x06006CBC RID: 27836
        float AnzahlPhasen { set; }

        // Token: 0x17001124 RID: 4388
        // (set) Token: 0x06006CBE RID: 27838
        int Anzahl_Einspeisephasen { set; }

        // Token: 0x17001125 RID: 4389
        // (set) Token: 0x06006CC0 RID: 27840
        float C0 { set; }

        // Token: 0x17001126 RID: 4390
        // (set) Token: 0x06006CC2 RID: 27842
        float C10 { set; }

        // Token: 0x17001127 RID: 4391
        // (set) Token: 0x06006CC4 RID: 27844
        float C100 { set; }

        // Token: 0x17001128 RID: 4392
        // (set) Token: 0x06006CC6 RID: 27846
        float C20 { set; }

        // Token: 0x17001129 RID: 4393
        // (set) Token: 0x06006CC8 RID: 27848
        float C30 { set; }

        // Token: 0x1700112A RID: 4394
        // (set) Token: 0x06006CCA RID: 27850
        float C5 { set; }

        // Token: 0x1700112B RID: 4395
        // (set) Token: 0x06006CCC RID: 27852
        float C50 { set; }

        // Token: 0x1700112C RID: 4396
        // (set) Token: 0x06006CCD RID: 27853
        Guid Company { set; }

        // Token: 0x1700112D RID: 4397
        string Description { set; }

        // Token: 0x1700112E RID: 4398
        // (set) Token: 0x06006CD2 RID: 27858
        float Einspeisung_ab_kw { set; }

        // Token: 0x1700112F RID: 4399
        // (set) Token: 0x06006CD4 RID: 27860
        float Eta_MPP_100 { set; }

        // Token: 0x17001130 RID: 4400
        // (set) Token: 0x06006CD6 RID: 27862
        float Eta_MPP_20 { set; }

        // Token: 0x17001131 RID: 4401
        // (set) Token: 0x06006CD8 RID: 27864
        float MaxEingangsSpannung { set; }

        // Token: 0x17001132 RID: 4402
        // (set) Token: 0x06006CDA RID: 27866
        float MaxLeistung_AC { set; }

        // Token: 0x17001133 RID: 4403
        // (set) Token: 0x06006CDC RID: 27868
        float MaxStrom_DC { set; }

        // Token: 0x17001134 RID: 4404
        // (set) Token: 0x06006CDE RID: 27870
        float Max_DC_Leistung { set; }

        // Token: 0x17001135 RID: 4405
        // (set) Token: 0x06006CE0 RID: 27872
        float Maximale_Leistung_pro_Mpp { set; }

        // Token: 0x17001136 RID: 4406
        // (set) Token: 0x06006CE2 RID: 27874
        float Maximaler_Strom_pro_Mpp { set; }

        // Token: 0x17001137 RID: 4407
        // (set) Token: 0x06006CE4 RID: 27876
        float MinMPPSpannung { set; }

        // Token: 0x17001138 RID: 4408
        // (set) Token: 0x06006CE6 RID: 27878
        float Nachtverbrauch { set; }

        // Token: 0x17001139 RID: 4409
        // (set) Token: 0x06006CE8 RID: 27880
        float NennLeistung_AC { set; }

        // Token: 0x1700113A RID: 4410
        // (set) Token: 0x06006CEA RID: 27882
        float NennLeistung_DC { set; }

        // Token: 0x1700113B RID: 4411
        // (set) Token: 0x06006CEC RID: 27884
        float Nenspannung_DC { set; }

        // Token: 0x1700113C RID: 4412
        // (set) Token: 0x06006CEE RID: 27886
        int NetzAnschluss { set; }

        // Token: 0x1700113D RID: 4413
        // (set) Token: 0x06006CF0 RID: 27888
        float StandByVerbrauch { set; }

        // Token: 0x1700113E RID: 4414
        // (set) Token: 0x06006CF2 RID: 27890
        bool Trafolos { set; }

        // Token: 0x1700113F RID: 4415
        // (set) Token: 0x06006CF4 RID: 27892
        float UmppMax { set; }

        // Token: 0x17001140 RID: 4416
        // (set) Token: 0x06006CF6 RID: 27894
        float UmppMin { set; }

        // Token: 0x06006CF7 RID: 27895
        void CancelAllChanges();

        // Token: 0x06006CF8 RID: 27896
        void Initialize();

        // Token: 0x06006CF9 RID: 27897
        void NewCompany();

        // Token: 0x06006CFA RID: 27898
        void SaveAllChanges();
    }
}
