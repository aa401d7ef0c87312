/*
 * Copies data from an older-format SQL CE database file into a newer one. ConvertDataSets checks a
 * configuration flag and that the old file exists, then opens both files and passes the two
 * connections to Db31To35Converter. OnUpdate is passed along as the converter's progress callback,
 * so its messages reach the optional progress display. When conversion finishes, the flag is set
 * and later calls do nothing, while any exception only shows an error message box.
 */
using System;
using System.Data.SqlServerCe;
using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.DB;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.DB
{
    public class DbConvert31To35Presenter
    {
        private readonly string _file31;
        private readonly string _file35;
        private readonly IDBUpdateProgress _iDBUpdateProgress;
        // ReSharper disable once InconsistentNaming
        private readonly string _sqlCeConnectionString;

        /// <summary>
        /// Initializes a new instance of the <see cref="DbConvert31To35Presenter"/> class.
        /// </summary>
        /// <param name="file35"></param>
        /// <param name="file31"></param>
        /// <param name="iDbUpdateProgress"></param>
        // ReSharper disable once InconsistentNaming
        public DbConvert31To35Presenter(string file35, string file31, IDBUpdateProgress iDbUpdateProgress)
        {
            // The resource string serves as a format template, and each connection fills in its
            // own file path as the single argument.
            _sqlCeConnectionString = Resources.connectionString;
            _iDBUpdateProgress = iDbUpdateProgress;
            _file31 = file31;
            _file35 = file35;
        }

        /// <summary>
        /// Returns true only when the import flag is still unset and the old file exists, so a
        /// missing file or an earlier import leaves conversion skipped.
        /// </summary>
        private bool CanConvert31Files()
        {
            bool boolResult = false;

            if (!ProgramConfiguration.IniObj.Instance.FormerDbFilesImported)
            {
                if (System.IO.File.Exists(_file31))
                {
                    boolResult = true;
                }
            }
            return (boolResult);
        }

        /// <summary>
        /// Converts the data sets.
        /// </summary>
        public void ConvertDataSets()
        {
            AlsavexUpdateEventHandler up;

            try
            {
                up = OnUpdate;

                if (CanConvert31Files())
                {
                    using (SqlCeConnection sqlCeConnection31 = new SqlCeConnection(String.Format(_sqlCeConnectionString, _file31)))
                    {
                        using (SqlCeConnection sqlCeConnection35 = new SqlCeConnection(String.Format(_sqlCeConnectionString, _file35)))
                        {
                            sqlCeConnection31.Open();
                            sqlCeConnection35.Open();

                            Db31To35Converter conv31To35 =
                                new Db31To35Converter(sqlCeConnection31, sqlCeConnection35, up);
                            // The progress dialog opens only when the converter reports it can
                            // update, but ConvertAll below runs either way.
                            if (conv31To35.CanUpdateDb)
                            {
                                if (_iDBUpdateProgress != null)
                                {
                                    _iDBUpdateProgress._ShowDialog();
                                }
                            }

                            conv31To35.ConvertAll();

                            sqlCeConnection31.Close();
                            sqlCeConnection35.Close();

                            if (_iDBUpdateProgress != null)
                            {
                                _iDBUpdateProgress.UpdateTerminated();
                            }
                            // This runs only after a successful conversion, so a failure leaves
                            // the flag false and the next call tries again.
                            ProgramConfiguration.IniObj.Instance.FormerDbFilesImported = true;
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Every exception, including a failure to open either file, ends here and is
                // reported only by this message box.
                MessageBox.Show(Resources.RS_Fehler_beim_Import_der_Daten, Resources.RS_Fehler);
            }
        }

        /// <summary>
        /// Forwards each batch of converter messages to the progress display, or ignores them when
        /// none was supplied.
        /// </summary>
        private void OnUpdate(object sender, AlsavexUpdateEventArgs e)
        {
            if (_iDBUpdateProgress != null)
            {
                _iDBUpdateProgress.AddUpdateInfos(e.Messages);
            }
        }

    }
}
