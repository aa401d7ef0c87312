using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq.Expressions;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AFA RID: 2810
    public interface IInverterGridConService
    {
        // Token: 0x06006E38 RID: 28216
        void EqualizeAllMppTrackerValues(DbInverterGridConViewModel dbBatterieViewModel);

        // Token: 0x06006E39 RID: 28217
        DBBasicDataViewModel GetDBBasicDataViewModel(Guid id);

        // Token: 0x06006E3A RID: 28218
        DbInverterGridConViewModel GetInverterGridConViewModel(Guid id);

        // Token: 0x06006E3C RID: 28220
        void SaveDbBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel);

        // Token: 0x06006E3D RID: 28221
        void SaveViewModel(DbInverterGridConViewModel dbInverterGridConViewModel);

        // Token: 0x06006E3E RID: 28222
        void SetCapactiyCurrentSplineValues(DbInverterGridConViewModel dbInvGridViewModel);

        // Token: 0x06006E3F RID: 28223
        void SetNumberOfMPPTRacker(DbInverterGridConViewModel dbBatterieViewModel);

        // Token: 0x06006E40 RID: 28224
        Dictionary<string, string> ValidateInverterGridConViewModel(DbInverterGridConViewModel dbInverterGridConViewModel);

        // Token: 0x06006E42 RID: 28226
        ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCompanies();

        // Token: 0x06006E44 RID: 28228
        string RefName<T>(Expression<Func<T, object>> path);

        // Token: 0x06006E46 RID: 28230
        void SaveAllChangesInContext();

        /// <summary>
        /// This interface does not extend IDisposable, so a using block cannot wrap it. Callers
        /// must call Dispose themselves, ideally in a finally block, so it still runs when a save
        /// or validation step throws. Call SaveAllChangesInContext first if pending edits are to be
        /// kept.
        /// </summary>
        void Dispose();
    }
}
