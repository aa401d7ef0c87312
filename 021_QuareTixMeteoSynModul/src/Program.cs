/*
 * Starts the WinForms application. It registers a handler for unhandled exceptions, honours the
 * "break" and "smoketest" feature toggles, then runs the MeteoSynModul form on an STA thread.
 */
using System;
using System.Windows.Forms;

namespace QuareTix.MeteoSynModul
{
    public static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            AppDomain currentDomain = AppDomain.CurrentDomain;
            currentDomain.UnhandledException += UnhandledExceptionHandler;

            if (FeatureToggle.IsOn("break"))
            {
                MessageBox.Show("its time to attach vs");
                System.Diagnostics.Debugger.Break();
            }

            // Exits with code 1 before any window is created; the return after Environment.Exit is
            // never reached.
            if (FeatureToggle.IsOn("smoketest"))
            {
                Environment.Exit(1);
                return;
            }

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MeteoSynModul());
        }

        private static void UnhandledExceptionHandler(object sender, UnhandledExceptionEventArgs ex)
        {
            // frm starts as Abort, so if the cast or the dialog throws, the finally block still
            // exits the application; only Retry or Ignore keep it running.
            DialogResult frm = DialogResult.Abort;
            try
            {
                var exception = (Exception)ex.ExceptionObject;
                frm = MessageBox.Show("Please contact the developers with the following information:\n\n" + exception.Message + exception.StackTrace,
                    "Application Error",  // Title bar
                    MessageBoxButtons.AbortRetryIgnore,     // Buttons
                    MessageBoxIcon.Stop);                    // Icon
            }
            finally
            {
                if (frm == DialogResult.Abort)
                    Application.Exit();
            }
        }
    }
}
