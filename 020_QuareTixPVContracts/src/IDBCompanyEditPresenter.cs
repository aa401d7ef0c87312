using System;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD0 RID: 2768
    public interface IDBCompanyEditPresenter
    {
        // Token: 0x170010EA RID: 4330
        // (get) Token: 0x06006C26 RID: 27686
        bool CanAddCompanyToFavorites { get; }

        // Token: 0x170010EB RID: 4331
        // (get) Token: 0x06006C27 RID: 27687
        bool CanCopyProduct { get; }

        // Token: 0x170010EC RID: 4332
        // (get) Token: 0x06006C28 RID: 27688
        bool CanDeleteProduct { get; }

        // Token: 0x170010ED RID: 4333
        // (get) Token: 0x06006C29 RID: 27689
        bool CanEditCompany { get; }

        // Token: 0x170010EE RID: 4334
        // (get) Token: 0x06006C2A RID: 27690
        bool CanOk { get; }

        // Token: 0x170010EF RID: 4335
        // (get) Token: 0x06006C2B RID: 27691
        bool CanRemoveCompanyFromFavorites { get; }

        // Token: 0x170010F0 RID: 4336
        // (set) Token: 0x06006C2D RID: 27693
        string CompanyName { set; }

        // Token: 0x170010F1 RID: 4337
        // (set) Token: 0x06006C2F RID: 27695
        string InternetAdress { set; }

        // Token: 0x170010F2 RID: 4338
        // (get) Token: 0x06006C30 RID: 27696
        // (set) Token: 0x06006C31 RID: 27697
        bool OnlyFavorites { get; set; }

        // Token: 0x170010F3 RID: 4339
        // (get) Token: 0x06006C32 RID: 27698
        // (set) Token: 0x06006C33 RID: 27699
        bool OnlyUserDefinied { get; set; }

        // Token: 0x170010F4 RID: 4340
        // (get) Token: 0x06006C34 RID: 27700
        // (set) Token: 0x06006C35 RID: 27701
        Guid SelectedCompanyID { get; set; }

        // Token: 0x06006C36 RID: 27702
        void AddCompanyToFavorites();

        // Token: 0x06006C37 RID: 27703
        bool CanSave(string companyName);

        // Token: 0x06006C38 RID: 27704
        void CopyCompany();

        // Token: 0x06006C39 RID: 27705
        void DeleteCompany();

        // Token: 0x06006C3A RID: 27706
        TreeNodeAdapter GetTreeNodeAdpterFromCaption(string caption);

        // Token: 0x06006C3B RID: 27707
        void Initialize();

        // Token: 0x06006C3C RID: 27708
        void NewCompany();

        // Token: 0x06006C3D RID: 27709
        void RemoveCompanyFromFavorites();
    }
}
