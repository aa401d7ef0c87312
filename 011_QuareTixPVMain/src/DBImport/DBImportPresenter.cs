/*
 * Imports the database file named by FileName into ConfigInfo.DbUserPath through a SqlCeUpdater,
 * with a progress dialog open for the length of the update. The view then shows either the success
 * text or the exception's message. While the update runs, each event from the updater goes through
 * LoadOnAlsavexUpdateEvent. That handler drops items ruled out by the constraint manager's company
 * lists or by a disabled feature flag, and passes the remaining messages to the progress display.
 * FileName must be set before ImportFile, and DefaultDir before Init, which copies the filter and
 * directory into the view.
 */
using System;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.DBImport
{
    internal class DBImportPresenter : IDBImportPresenter
    {
        public IDBImportView View { get; set; }
        public IDBUpdateProgress IDBUpdateProgress { get; set; }
        public IDbViewLoader IDbViewLoader { get; set; }
        public IConstraintManager IConstraintManager { get; set; }
        public IDBVersionChecker IDBVersionChecker { get; set; }
        public IFeaturesManager IFeaturesManager { get; set; }
        public string Title { [MethodImpl(MethodImplOptions.NoInlining)]get { return null; } }
        public string FileName { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }
        public string Filter { [MethodImpl(MethodImplOptions.NoInlining)]get { return "PVSOLpremium DB|PVSOLpremium.sdf"; } }
        public string DefaultDir { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void ImportFile()
        {
            // The handler is built before the dialog opens so the updater can report each item
            // back while it works.
            AlsavexUpdateEventHandler eventHandler = LoadOnAlsavexUpdateEvent;
            IDBUpdateProgress._ShowDialog();
            try
            {
                var sqlCeUpdater = new SqlCeUpdater(FileName, ConfigInfo.DbUserPath, eventHandler);
                sqlCeUpdater.DoUpdate();
            }
            catch (Exception ex)
            {
                // Any exception from building the updater or from DoUpdate ends the progress
                // display, shows only the exception's message and skips the success text.
                IDBUpdateProgress.UpdateTerminated();
                View.ShowMessage(ex.Message);
                return;
            }
            IDBUpdateProgress.UpdateTerminated();
            View.ShowMessage(Resources.RS_DatenbankErfolgreichImportiert);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Init()
        {
            View.Filter = Resources.RS_DatenbankenSdfSdfAccessDatenbankenMdbMdb;
            View.InitialDirectory = DefaultDir;
        }

        /*
         * Subscription to DB-update event
         */
        [MethodImpl(MethodImplOptions.NoInlining)]
        void LoadOnAlsavexUpdateEvent(object sender, AlsavexUpdateEventArgs e)
        {
            // A null item means this product type has no company constraint, so it goes straight
            // to the feature checks.
            IConstraintManagerItem plnConstraint = IConstraintManager.GetItem(e.ProductTypeID);
            if (plnConstraint != null)
            {
                // A company passes when it is on the allowed list, or when the allowed list is empty;
                // the forbidden list is checked afterwards in either case.
                bool valuesWithCompanyIdFound = plnConstraint.AllowedCompanyList.Exists(g => g.Equals(e.CompanyID)) ||
                    (plnConstraint.AllowedCompanyList.Count == 0);
                // With an allowed list of {5, 7}, CompanyID 9 returns here; with an empty allowed
                // list, 9 goes on to the forbidden check.
                if (valuesWithCompanyIdFound == false)
                {
                    // Application.DoEvents lets the window process pending messages even for items
                    // that are skipped.
                    Application.DoEvents();
                    return;
                }
                if (plnConstraint.ForbiddenCompanyList.Exists(g => g.Equals(e.CompanyID)))
                {
                    Application.DoEvents();
                    return;
                }
            }
            // Production tariffs, demand tariffs and utility companies are forwarded only when
            // WithTariffUpdate is on; every other product type passes this gate.
            bool isProductionOrDemandOrUtilityCo = e.ProductTypeID.Equals(DBProductTypeInfo.ProductionTariffId) ||
                                                   e.ProductTypeID.Equals(DBProductTypeInfo.DemandTariffId) ||
                                                   e.ProductTypeID.Equals(DBProductTypeInfo.UtilityCompanyId);
            if (!isProductionOrDemandOrUtilityCo || IFeaturesManager.WithTariffUpdate)
            {
                // Bidirectional inverters, batteries and generators each need their own feature
                // flag, and a missing flag returns without forwarding the messages.
                if (e.ProductTypeID.Equals(DBProductTypeInfo.PvInvBidirectionalId))
                {
                    if (!IFeaturesManager.WithBatterieInvUpdate)
                    {
                        return;
                    }
                }
// ReSharper disable once InvertIf
                if (e.ProductTypeID.Equals(DBProductTypeInfo.PvBatterieId))
                {
                    if (!IFeaturesManager.WithBatterieUpdate)
                    {
                        return;
                    }
                }
                // ReSharper disable once InvertIf
                if (e.ProductTypeID.Equals(DBProductTypeInfo.GeneratorId))
                {
                    if (!IFeaturesManager.WithGeneratorUpdate)
                    {
                        return;
                    }
                }
                // Only items that pass every check reach the progress display.
                IDBUpdateProgress.AddUpdateInfos(e.Messages);
            }
        }
    }
}
