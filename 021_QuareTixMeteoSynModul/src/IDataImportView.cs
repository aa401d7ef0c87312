/*
 * Contract between the data import presenter and its view. The view exposes the time span (Von,
 * Bis), data source, header table and unit choices. The presenter marks and clears errors per
 * month for irradiation and temperature, and for the time span. It pushes month values with
 * SetData and can lock the temperature column. The view reports user edits and unit changes
 * through its five events.
 */
using System;
using System.Collections.Generic;
using System.Data;

namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// DefaultValue999 is value 0, so default(TemperatureUnit) is this member.
    /// </summary>
    public enum TemperatureUnit
    {
        DefaultValue999,
        Celsius,
        Fahrenheit
    }

    public interface IDataImportView
    {
        #region Properties

        string Bis { get; set; }

        string DSource { get; set; }

        DataTable Header { get; set; }

        Dictionary<IrradiationImportUnit, string> IrradiationUnits { get; set; }

        Dictionary<TemperatureUnit, string> TempUnits { get; set; }

        string Von { get; set; }

        #endregion Properties

        #region Methods

        void ClearIrradiationError(int month);

        void ClearTemperatureError(int month);

        void ClearTimespanError();

        bool IsTemperatureWithInput();

        void MarkIrradiationError(int month, string msg);

        void MarkTemperatureError(int month, string msg);

        void MarkTimespanError();

        void SetData(List<MonthVals> months);

        void SetSelectedIrradiationUnit(IrradiationImportUnit selectedIrradiationUnit);

        void SetSelectedTemperatureUnit(TemperatureUnit selectedTempUnit);

        void TemperatureColIsEditable(bool editable);

        #endregion Methods

        #region EventHandler

        event DataImportView.CancelEventHandler CancelClick;

        event DataImportView.DataChangedEventHandler DataChanged;

        event DataImportView.InputChangedEventHandler InputChanged;

        event DataImportView.IrradiationUnitChangedEventHandler IrradiationUnitChanged;

        event DataImportView.TemperatureUnitChangedEventHandler TempUnitChanged;

        #endregion EventHandler
    }

    /// <summary>
    /// Einheiten der WbvImport-Klasse
    /// </summary>
    public enum IrradiationImportUnit
    {
        /// <summary>
        /// This enum lacks Wh_m2 and kJd_m2, so numbers differ from IrradiationUnit: Whd_m2 is 0
        /// here but 1 there. Map between the two by name, not by integer cast.
        /// </summary>
        Whd_m2,
        kWhd_m2,
        kWhm_m2,
        MJ_m2,
        W_m2
    }

    public enum IrradiationUnit
    {
        Wh_m2,
        Whd_m2,
        kWhd_m2,
        kJd_m2,
        MJ_m2,
        W_m2
    }
}
