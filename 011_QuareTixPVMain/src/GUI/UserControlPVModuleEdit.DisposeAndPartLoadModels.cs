/*
 * Releases the ks6WsEGtii field when disposing managed resources. Also refills the part-load model
 * list p06TcG2UaN with exactly two fixed resource entries, so its indices 0 and 1 always map to
 * those entries.
 */
namespace QuareTix.PV.Main.GUI
{
    partial class UserControlPVModuleEdit
    {

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (ks6WsEGtii != null))
            {
                ks6WsEGtii.Dispose();
            }
            base.Dispose(disposing);
        }

        private void FillPartLoadModels()
        {
            // Clearing first keeps the list at two items on repeated calls, which the 0/1
            // SelectedIndex logic in the other part of this class relies on.
            this.p06TcG2UaN.Items.Clear();
            this.p06TcG2UaN.Items.Add(QuareTix.PV.Main.Properties.Resources.RS_Teillast_PVSOL);
            this.p06TcG2UaN.Items.Add(QuareTix.PV.Main.Properties.Resources.RS_Teillast_ZweiDioden);
        }
    }
}
