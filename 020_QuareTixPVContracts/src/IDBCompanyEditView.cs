using System;
using System.Data;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AD1 RID: 2769
    public interface IDBCompanyEditView
    {
        // Token: 0x170010F5 RID: 4341
        // (set) Token: 0x06006C3F RID: 27711
        string CaptionText { set; }

        // Token: 0x170010F6 RID: 4342
        // (set) Token: 0x06006C41 RID: 27713
        string CompanyName { set; }

        // Token: 0x170010F7 RID: 4343
        // (set) Token: 0x06006C43 RID: 27715
        string InternetAdress { set; }

        // Token: 0x170010F8 RID: 4344
        // (set) Token: 0x06006C45 RID: 27717
        bool IsReadOnly { set; }

        // Token: 0x170010F9 RID: 4345
        // (set) Token: 0x06006C47 RID: 27719
        DataSet SetAllCompanies { set; }

        // Token: 0x06006C48 RID: 27720
        void SelectCompany(Guid companyID);

        // Token: 0x06006C49 RID: 27721
        void UpdateBtnStatus();

        // Token: 0x06006C4A RID: 27722
        void UpdateTreeView();
    }
}
