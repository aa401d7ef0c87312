/*
 * Drives a monthly weather data entry form. It fills the view with twelve month rows, unit choices
 * and a one-row header table, then re-validates on each DataChanged notification from the view.
 * Validation converts each month's irradiation, and each temperature when a temperature unit is
 * chosen, writes the converted values into the shared LocationWithMonthlyValues, and marks bad
 * cells in the view. GetDataImportValues reruns that check and, only when nothing failed, stamps
 * source, units and year range onto the same object that GetData returns. The current units live
 * in two fields that every check reads, so a unit change takes effect at the next validation.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using QuareTix.MeteoSynModul.Properties;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class DataImportPresenter : IDataImportPresenter
    {
        public static ILog log = LogManager.GetLogger(typeof(DataImportPresenter));

        private const string IrradiationColName = "G";
        private const string MonthColName = "Month";
        private const string TableName = "head";
        private const string TempColName = "T";
        /// <summary>
        /// Also the starting irradiation of each month row. Before each validation every month of
        /// the result is reset to this value and to the temperature default below, so a month whose
        /// input fails keeps them.
        /// </summary>
        private const double _defaultIrradiationValue = 50;
        private const double _defaultTemperatureValue = -999;
        private readonly IDataImportView _dataImportView;
        private readonly IrradiationImportConverter _irradiationConverter = new IrradiationImportConverter();
        private readonly LocationWithMonthlyValues _locationWithMonthlyValues;
        private readonly TemperatureConverter _temperatureConverter = new TemperatureConverter();
        /// <summary>
        /// Twelve month rows handed to the view through SetData; CheckInputValues reads G and T
        /// from these same objects by index 0 to 11.
        /// </summary>
        private readonly List<MonthVals> _year = new List<MonthVals>();
        private IrradiationImportUnit _actualIrradiationUnit;
        private TemperatureUnit _actualTemperatureUnit;
        /// <summary>
        /// Set by CheckInputValues; GetDataImportValues returns null while it is true.
        /// </summary>
        private bool _inputHasErrors;
        public delegate void InputCancelEventHandler();

        public delegate void InputCorrectEventHandler(LocationWithMonthlyValues locationWithMonthlyValues);

        public event InputCancelEventHandler InputCancelClick;

        public event InputCorrectEventHandler InputOkClick;

        public DataImportPresenter(IDataImportView uc, LocationWithMonthlyValues location)
        {
            _locationWithMonthlyValues = location;
            _actualTemperatureUnit = TemperatureUnit.DefaultValue999;
            _actualIrradiationUnit = IrradiationImportUnit.W_m2;
            _dataImportView = uc;
            // Handlers are attached before ViewInitDone runs, as its summary requires.
            BindUiEvents();
            ViewInitDone();
        }

        /// <summary>
        /// Copies obj by serializing it into a memory stream and reading it back, so T and
        /// everything it references must be serializable. Rewinding to position 0 is needed because
        /// Serialize leaves the stream at its end.
        /// </summary>
        public static T DeepClone<T>(T obj)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                BinaryFormatter bf = new BinaryFormatter();
                bf.Serialize(ms, obj);
                ms.Position = 0;
                return (T) bf.Deserialize(ms);
            }
        }

        /// <summary>
        /// Returns the same instance that validation fills, without running any check.
        /// </summary>
        public LocationWithMonthlyValues GetData()
        {
            return _locationWithMonthlyValues;
        }

        /// <summary>
        /// Validates first and returns null on any error, leaving source and years untouched even
        /// though G and T were already rewritten by the check. The units set below match the
        /// conversions CheckInputValues performs, W/m2 input stored as Whd_m2 and temperatures
        /// stored in Celsius.
        /// </summary>
        public LocationWithMonthlyValues GetDataImportValues()
        {
            CheckInputValues();
            if (_inputHasErrors)
            {
                return null;
            }

            _locationWithMonthlyValues.location.DSource = _dataImportView.DSource;
            _locationWithMonthlyValues.IrradiationUnit = IrradiationUnit.Whd_m2;
            _locationWithMonthlyValues.TemperatureUnit = TemperatureUnit.Celsius;
            _locationWithMonthlyValues.location.GStart = GetYearOrDefault(_dataImportView.Von);
            _locationWithMonthlyValues.location.GEnd = GetYearOrDefault(_dataImportView.Bis);
            return _locationWithMonthlyValues;
        }

        /// <summary>
        ///     Must to be called to set up the data of this object.
        ///     This method has to be called after all events are registered!
        /// </summary>
        public void ViewInitDone()
        {
            SetHeaderTable();
            SetIrradiationUnits();
            SetTempUnits();
            BindDataTable();
            BindLocationElements();
            SetSelectedUnits();
        }

        /// <summary>
        /// Month labels are the abbreviated month names of a specific culture built from the UI
        /// language; only the first twelve entries of that array are used. Each call appends twelve
        /// rows, each starting at irradiation 50 with an empty temperature.
        /// </summary>
        private void BindDataTable()
        {
            string languageIso2 = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
            string[] monthnames = CultureInfo.CreateSpecificCulture(languageIso2).DateTimeFormat.AbbreviatedMonthNames;
            for (int i = 0; i < 12; i++)
            {
                _year.Add(new MonthVals { G = _defaultIrradiationValue, T = string.Empty, Month = monthnames[i] });
            }
            _dataImportView.SetData(_year);
        }

        private void BindLocationElements()
        {
            _dataImportView.DSource = _locationWithMonthlyValues.location.DSource;
        }

        private void BindUiEvents()
        {
            _dataImportView.IrradiationUnitChanged += OnIrradiationUnitChanged;
            _dataImportView.TempUnitChanged += OnTempUnitChanged;
            _dataImportView.DataChanged += OnDataChanged;
        }

        /// <summary>
        /// Converts the value to W/m2 for the month, passed as 0 to 11, before validating. A true
        /// result from PerformValidation is treated as a failure and raised as EvaluateException,
        /// which the caller catches.
        /// </summary>
        private void CheckIfIrradiationIsValid(double testVal, int month)
        {
            double valueInWattPerSquareMeter = _irradiationConverter.Convert(testVal, _actualIrradiationUnit,
                                                                             IrradiationImportUnit.W_m2, month);
            var validator = new IrradiationValidator();
            if (validator.PerformValidation((valueInWattPerSquareMeter)))
            {
                throw new EvaluateException();
            }
        }

        /// <summary>
        /// The catch turns every failure into EvaluateException, whether a string that does not
        /// parse as a number under the current culture, such as an empty field, or a validation
        /// violation after conversion to Celsius.
        /// </summary>
        private void CheckIfTemperatureIsValid(string testValue)
        {
            try
            {
                double val = Convert.ToDouble(testValue);
                double valueConvertedInCelsius = _temperatureConverter.Convert(val, _actualTemperatureUnit,
                                                                               TemperatureUnit.Celsius);
                var validator = new TemperatureValidator();
                validator.PerformValidation(valueConvertedInCelsius);
                if (validator.HasValidationViolations())
                {
                    throw new EvaluateException();
                }
            }
            catch
            {
                throw new EvaluateException();
            }
        }

        /// <summary>
        /// Clears all error marks and the flag, then checks the year range and every month, setting
        /// _inputHasErrors on any failure.
        /// </summary>
        private void CheckInputValues()
        {
            _inputHasErrors = false;
            try
            {
                _dataImportView.ClearTimespanError();
                int von = 0;
                // A year that fails to parse stays 0. For example, Von "abc" with Bis "1990"
                // passes, while Von "2000" with Bis "1990" is marked as a timespan error.
                int.TryParse(_dataImportView.Von, out von);
                int bis = 0;
                int.TryParse(_dataImportView.Bis, out bis);

                if (bis < von)
                {
                    throw new Exception();
                }
            }
            catch (Exception)
            {
                _inputHasErrors = true;
                _dataImportView.MarkTimespanError();
            }

            // Temperatures are read only when a real unit is chosen; with DefaultValue999 every
            // month keeps the default of -999.
            bool temperatureIsExisting = (_actualTemperatureUnit == TemperatureUnit.DefaultValue999) == false;
            for (int i = 0; i < 12; i++)
            {
                _dataImportView.ClearIrradiationError(i);
                // Defaults are written first, so a failed month holds a default rather than a
                // value from an earlier valid check.
                _locationWithMonthlyValues.T[i] = _defaultTemperatureValue;
                _locationWithMonthlyValues.G[i] = _defaultIrradiationValue;
                try
                {
                    // Validation runs in W/m2, but the stored value is converted to Whd_m2, the
                    // unit GetDataImportValues reports.
                    CheckIfIrradiationIsValid(_year[i].G, i);
                    _locationWithMonthlyValues.G[i] = _irradiationConverter.Convert(
                        _year[i].G, _actualIrradiationUnit,
                        IrradiationImportUnit.Whd_m2, i);
                }
                catch
                {
                    _dataImportView.MarkIrradiationError(i, Resources.DataImportPresenter_CheckInputValues_Wert_nicht_gültig);
                    _inputHasErrors = true;
                }
                _dataImportView.ClearTemperatureError(i);
                if (temperatureIsExisting)
                {
                    try
                    {
                        CheckIfTemperatureIsValid(_year[i].T);
                        _locationWithMonthlyValues.T[i] = _temperatureConverter.Convert(Convert.ToDouble(_year[i].T),
                                                                                        _actualTemperatureUnit,
                                                                                        TemperatureUnit.Celsius);
                    }
                    catch
                    {
                        _dataImportView.MarkTemperatureError(i, Resources.DataImportPresenter_CheckInputValues_Wert_nicht_gültig);
                        _inputHasErrors = true;
                    }
                }
            }
        }

        /// <summary>
        /// Any year that does not parse as an integer, such as an empty or non-numeric field,
        /// becomes 1899.
        /// </summary>
        private int GetYearOrDefault(string year)
        {
            try
            {
                return Int32.Parse(year);
            }
            catch (Exception)
            {
                return 1899;
            }
        }

        private void InitTableCols(DataTable table)
        {
            var colMonth = new DataColumn(MonthColName, typeof (string));
            var colIrradiation = new DataColumn(IrradiationColName, typeof (string));
            var colTemp = new DataColumn(TempColName, typeof (string));
            table.Columns.Add(colIrradiation);
            table.Columns.Add(colTemp);
            table.Columns.Add(colMonth);
        }

        private void OnDataChanged()
        {
            CheckInputValues();
        }

        private void OnIrradiationUnitChanged(IrradiationImportUnit newIrradiationUnit)
        {
            // Only stores the unit; values are reconverted at the next validation.
            _actualIrradiationUnit = newIrradiationUnit;
        }

        private void OnTempUnitChanged(TemperatureUnit newTempUnit)
        {
            _actualTemperatureUnit = newTempUnit;
            // The temperature column is editable only while a unit other than DefaultValue999 is
            // selected.
            _dataImportView.TemperatureColIsEditable(!(_actualTemperatureUnit == TemperatureUnit.DefaultValue999));
        }

        /// <summary>
        /// The header is a one-row table with string columns G, T and Month, in that order.
        /// </summary>
        private void SetHeaderTable()
        {
            var tableHead = new DataTable(TableName);
            InitTableCols(tableHead);
            tableHead.Rows.Add(tableHead.NewRow());
            _dataImportView.Header = tableHead;
        }

        private void SetIrradiationUnits()
        {
            _dataImportView.IrradiationUnits = IrradiationImportConverter.AvailableUnits();
        }

        private void SetSelectedUnits()
        {
            // Initial unit on the location; GetDataImportValues later replaces it with Whd_m2.
            _locationWithMonthlyValues.IrradiationUnit = IrradiationUnit.W_m2;
            _dataImportView.SetSelectedIrradiationUnit(_actualIrradiationUnit);
            // Temperature starts at DefaultValue999, matching the unit set in the constructor, so
            // the column starts locked.
            _dataImportView.SetSelectedTemperatureUnit(TemperatureUnit.DefaultValue999);
            _dataImportView.TemperatureColIsEditable(false);
        }

        private void SetTempUnits()
        {
            _dataImportView.TempUnits = TemperatureConverter.AvailableUnits();
        }
    }
}
