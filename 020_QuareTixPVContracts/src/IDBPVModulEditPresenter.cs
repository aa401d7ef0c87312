using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000ADA RID: 2778
    public interface IDBPVModulEditPresenter
    {
        // Token: 0x17001141 RID: 4417
        // (set) Token: 0x06006CFC RID: 27900
        float Alpha { set; }

        // Token: 0x17001142 RID: 4418
        // (set) Token: 0x06006CFE RID: 27902
        float Epsilon { set; }

        // Token: 0x17001143 RID: 4419
        // (set) Token: 0x06006D00 RID: 27904
        float Gewicht { set; }

        // Token: 0x17001144 RID: 4420
        // (set) Token: 0x06006D02 RID: 27906
        float ISCdT { set; }

        // Token: 0x17001145 RID: 4421
        // (set) Token: 0x06006D04 RID: 27908
        float ISCdTProz { set; }

        // Token: 0x17001146 RID: 4422
        // (get) Token: 0x06006D05 RID: 27909
        // (set) Token: 0x06006D06 RID: 27910
        bool IsISCdTProz { get; set; }

        // Token: 0x17001147 RID: 4423
        // (get) Token: 0x06006D07 RID: 27911
        // (set) Token: 0x06006D08 RID: 27912
        bool IsdUocdTInProz { get; set; }

        // Token: 0x17001148 RID: 4424
        // (set) Token: 0x06006D0A RID: 27914
        float LeistungsKoeff { set; }

        // Token: 0x17001149 RID: 4425
        // (set) Token: 0x06006D0C RID: 27916
        float Max_Systemspannung { set; }

        // Token: 0x1700114A RID: 4426
        // (get) Token: 0x06006D0D RID: 27917
        // (set) Token: 0x06006D0E RID: 27918
        bool MitTeilastverhalten { get; set; }

        // Token: 0x1700114B RID: 4427
        // (set) Token: 0x06006D10 RID: 27920
        float ModKap { set; }

        // Token: 0x1700114C RID: 4428
        // (set) Token: 0x06006D12 RID: 27922
        float SetBreite { set; }

        // Token: 0x1700114D RID: 4429
        // (set) Token: 0x06006D14 RID: 27924
        int SetCellType { set; }

        // Token: 0x1700114E RID: 4430
        // (set) Token: 0x06006D15 RID: 27925
        Guid SetCompany { set; }

        // Token: 0x1700114F RID: 4431
        // (set) Token: 0x06006D18 RID: 27928
        float SetErhoehung_U0 { set; }

        // Token: 0x17001150 RID: 4432
        // (set) Token: 0x06006D1A RID: 27930
        float SetG2 { set; }

        // Token: 0x17001151 RID: 4433
        // (set) Token: 0x06006D1C RID: 27932
        float SetHoehe { set; }

        // Token: 0x17001152 RID: 4434
        // (set) Token: 0x06006D1E RID: 27934
        float SetImpp_TL { set; }

        // Token: 0x17001153 RID: 4435
        // (set) Token: 0x06006D20 RID: 27936
        float SetIsc_TL { set; }

        // Token: 0x17001154 RID: 4436
        // (set) Token: 0x06006D22 RID: 27938
        float SetKurzschlussstrom { set; }

        // Token: 0x17001155 RID: 4437
        // (set) Token: 0x06006D24 RID: 27940
        float SetLaufspannung { set; }

        // Token: 0x17001156 RID: 4438
        // (set) Token: 0x06006D26 RID: 27942
        float SetLeistungsToleranzOben { set; }

        // Token: 0x17001157 RID: 4439
        // (set) Token: 0x06006D28 RID: 27944
        float SetLeistungsToleranzUnten { set; }

        // Token: 0x17001158 RID: 4440
        // (set) Token: 0x06006D2A RID: 27946
        float SetModulwirkungsgrad { set; }

        // Token: 0x17001159 RID: 4441
        // (set) Token: 0x06006D2C RID: 27948
        string SetName { set; }

        // Token: 0x1700115A RID: 4442
        // (set) Token: 0x06006D2E RID: 27950
        float SetNennleistung { set; }

        // Token: 0x1700115B RID: 4443
        // (set) Token: 0x06006D30 RID: 27952
        bool SetNurFuerTrafoWR { set; }

        // Token: 0x1700115C RID: 4444
        // (set) Token: 0x06006D32 RID: 27954
        float SetSpannung_im_MPP { set; }

        // Token: 0x1700115D RID: 4445
        // (set) Token: 0x06006D34 RID: 27956
        float SetStrom_im_MPP { set; }

        // Token: 0x1700115E RID: 4446
        // (set) Token: 0x06006D36 RID: 27958
        float SetUmpp_TL { set; }

        // Token: 0x1700115F RID: 4447
        // (set) Token: 0x06006D38 RID: 27960
        float SetUoc_TL { set; }

        // Token: 0x17001160 RID: 4448
        // (set) Token: 0x06006D3A RID: 27962
        float UocdT { set; }

        // Token: 0x17001161 RID: 4449
        // (set) Token: 0x06006D3C RID: 27964
        float UocdTProz { set; }

        // Token: 0x17001162 RID: 4450
        // (set) Token: 0x06006D3E RID: 27966
        float Winkelk { set; }

        // Token: 0x06006D3F RID: 27967
        void BerechneTeillastVerhalten();

        // Token: 0x06006D40 RID: 27968
        void BerechneWirkungsGrad();

        // Token: 0x06006D41 RID: 27969
        void CancelAllChanges();

        // Token: 0x06006D42 RID: 27970
        void Initialize();

        // Token: 0x06006D43 RID: 27971
        void NewCompany();

        // Token: 0x06006D44 RID: 27972
        void SaveAllChanges();
    }
}
