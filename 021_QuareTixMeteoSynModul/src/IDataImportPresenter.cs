/*
 * Presenter contract for the data import dialog. It returns the entered location values and raises
 * events when input is cancelled or accepted.
 */
using System;

namespace QuareTix.MeteoSynModul
{
    public interface IDataImportPresenter
    {
        #region Methods

        LocationWithMonthlyValues GetDataImportValues();

        #endregion Methods

        #region EventHandler

        event DataImportPresenter.InputCancelEventHandler InputCancelClick;

        event DataImportPresenter.InputCorrectEventHandler InputOkClick;

        #endregion EventHandler
    }
}
