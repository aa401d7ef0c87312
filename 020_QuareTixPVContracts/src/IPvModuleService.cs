using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq.Expressions;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000B08 RID: 2824
    public interface IPvModuleService
    {
        // Token: 0x06006F18 RID: 28440
        void SetSplineValues(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F19 RID: 28441
        DbPvModuleViewModel GetPvModuleViewModelForId(Guid id);

        // Token: 0x06006F1B RID: 28443
        void SaveDbBasicDataViewModel(DBBasicDataViewModel dbBasicDataViewModel);

        // Token: 0x06006F1C RID: 28444
        void CalculateBruttoArea(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F1D RID: 28445
        void CalculatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F1E RID: 28446
        void CalculateEfficency(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F1F RID: 28447
        Dictionary<string, string> ValidatePvModuleViewModel(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F20 RID: 28448
        void ValidatePartLoadValues(DbPvModuleViewModel dbPvModuleViewModel, Dictionary<string, string> errorList);

        // Token: 0x06006F21 RID: 28449
        void CalculatedIscdT(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F22 RID: 28450
        void CalculateUodT(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F23 RID: 28451
        void CalculatePartLoadOperation(DbPvModuleViewModel dbPvModuleViewModel, Dictionary<string, string> errorList);

        // Token: 0x06006F24 RID: 28452
        void SaveViewModel(DbPvModuleViewModel dbPvModuleViewModel);

        // Token: 0x06006F26 RID: 28454
        ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCellTypes();

        // Token: 0x06006F28 RID: 28456
        ObservableCollection<KeyValuePair<Guid, string>> GetAvailableCompanies();

        // Token: 0x06006F2A RID: 28458
        string RefName<T>(Expression<Func<T, object>> path);

        // Token: 0x06006F2C RID: 28460
        void SaveAllChangesInContext();

        /// <summary>
        /// Dispose is a plain member here, not IDisposable, so a using statement will not compile
        /// against this interface. Call it explicitly, for example in a finally block. Pending
        /// edits are saved by SaveAllChangesInContext, so call that before disposing if they should
        /// be kept. The view model passed to the Calculate and Validate methods stays in the
        /// caller's hands, so stop using this service after disposing rather than issuing further
        /// calls through it.
        /// </summary>
        void Dispose();
    }
}
