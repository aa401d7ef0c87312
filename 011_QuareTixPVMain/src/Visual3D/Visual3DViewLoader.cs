/*
 * Hosts a native 3D visualisation library inside the managed application. Start3D loads it through
 * Initialize, hands it function pointers to managed callbacks plus culture, paths and licence
 * flags, runs its main window through StartVisu3DMainwindow, and unloads it in a finally block.
 * While that window runs, the native side calls back into the public Start/Show/Premium methods,
 * which open managed dialogs and move data both ways through Visu3DXmlWriter and
 * Visual3DXmlReader. All state is static: the library handle, callback delegates, exported
 * pointers, chosen module ID and IsSaved. Native entry points are found by name on the current
 * handle, so every native call needs the library loaded.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Runtime.CompilerServices;
using QuareTix.PV.Main.GUI.Forms;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Calculation;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.PvField;
using QuareTix.Common;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using System.Windows.Forms;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using QuareTix.Common.Helper;
using System.IO;
using QuareTix.PV.Main.Serialization;

namespace QuareTix.PV.Main.Visual3D
{
    public static class Visual3DViewLoader
    {
        #region DLL Import

        /// <summary>
        /// _controlfp from the C runtime sets the control-word bits selected by mask to those of n
        /// and returns the resulting word; ResetFloatingPointControl calls it.
        /// </summary>
        [DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern int _controlfp(int n, int mask);

        private const int PC_64 = 0;
        private const int PC_53 = 65536;
        private const int EM_INVALID = 16;
        private const int EM_UNDERFLOW = 2;
        private const int EM_ZERODIVIDE = 8;
        private const int EM_OVERFLOW = 4;
        private const int EM_INEXACT = 1;
        private const int MCW_EM = 524288;
        /// <summary>
        /// ResetFloatingPointControl passes this value as the new control bits, not as the mask.
        /// </summary>
        private const int MCW_PC = 589855;

        /// <summary>
        /// Managed signatures of the callbacks whose pointers go to the native side; each bool
        /// tells the caller whether the action went through.
        /// </summary>
        private delegate bool DelegateDialogCallback();
        private delegate bool DelegateCheckPvModuleInDb(string sz);
        private delegate bool DelegateShowHelp(int i32);

        /// <summary>
        /// Signature of the native load entry called by Initialize: eleven pointers (host window
        /// handle, then ten callbacks), four ANSI string buffers for culture, ini path, temp
        /// directory and project file, then three flags.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private delegate void DelegateFunctionalityLoad(IntPtr mainFormHandle, IntPtr pvModuleDlg, IntPtr horizonDlg,
            IntPtr vSchaltDlg, IntPtr systemCheckDlg, IntPtr getNewProj, IntPtr saveProj, IntPtr saveProjAs,
            IntPtr minimizeHost, IntPtr checkPvModuleInDb, IntPtr show3dHelp,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder culture, [MarshalAs(UnmanagedType.LPStr)] StringBuilder pfadIni,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder pfadTempProjDir,
            [MarshalAs(UnmanagedType.LPStr)] StringBuilder projFileName,
            bool istDemo, bool istResultLogger, bool quality);

        /// <summary>
        /// Native export called by SetApplState3D with a 16-bit state value.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private delegate void DelegateApplStateChanged([MarshalAs(UnmanagedType.I2)] Int16 applState);

        /// <summary>
        /// Native export that PremiumProjectSaveAs calls to tell the library the new project file
        /// path.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private delegate void DelegateProjFileChanged([MarshalAs(UnmanagedType.LPStr)] StringBuilder projFileName);

        /// <summary>
        /// Native export taking no arguments that both save callbacks call before reading the 3D
        /// data back into the model.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private delegate void DelegateDataExchange();

        [UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        private delegate Int32 DelegateExternalCaller();

        #endregion

        #region CalledBy Visual3D

        /// <summary>
        /// The callback delegates sit in static fields so they stay reachable while native code may
        /// call through the pointers made from them; once the garbage collector frees a delegate,
        /// its pointer is no longer valid.
        /// </summary>
        private static DelegateDialogCallback pvModuleDlgCallback;

        private static DelegateDialogCallback horizonDlgCallback;

        private static DelegateDialogCallback invVerschaltungCallback;

        private static DelegateDialogCallback systemCheckCallback;

        private static DelegateDialogCallback newProjectCallback;

        private static DelegateDialogCallback saveProjectCallback;

        private static DelegateDialogCallback saveProjectAsCallback;

        private static DelegateDialogCallback minimizeHostCallback;

        private static DelegateCheckPvModuleInDb checkPvModuleInDbCallback;

        private static DelegateShowHelp show3DHelpCallback;

        #endregion

        /// <summary>
        /// Set by Initialize: P0 holds the host window handle and P1 to P10 the function pointers
        /// of the ten callback delegates, in the order the load entry expects them.
        /// </summary>
        public static IntPtr P0;
        public static IntPtr P1;
        public static IntPtr P2;
        public static IntPtr P3;
        public static IntPtr P4;
        public static IntPtr P5;
        public static IntPtr P6;
        public static IntPtr P7;
        public static IntPtr P8;
        public static IntPtr P9;
        public static IntPtr P10;
        /// <summary>
        /// Start3D clears it before the native window opens; the save callbacks set it to true.
        /// </summary>
        public static bool IsSaved=false;
        /// <summary>
        /// Zero whenever the library is not loaded; Is3DLoaded reads it and UnloadVisual3Ddll
        /// resets it.
        /// </summary>
        private static IntPtr libraryHandle = IntPtr.Zero;
        /// <summary>
        /// Static, so the module last picked in StartPvModuleDlg is preselected the next time the
        /// dialog opens, also in a later 3D session; Initialize fills in the prototype module only
        /// while it is still empty.
        /// </summary>
        private static Guid selectedPvModuleId;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static Int32 StartVisu3DMainwindow()
        {
            // Needs Initialize to have loaded the library first; the export name comes from the
            // string table.
            IntPtr procAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74344));
            DelegateExternalCaller externalCaller = (DelegateExternalCaller)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(procAddress,
                typeof(DelegateExternalCaller));
            // Synchronous call into the native main window; Start3D passes its int result on.
            return externalCaller();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool Initialize(bool istResultLogger, IntPtr handle)
        {
            try
            {
                // The delegates are assigned before the pointers below are taken, so each pointer
                // refers to a delegate kept alive by its static field.
                pvModuleDlgCallback = StartPvModuleDlg;
                horizonDlgCallback = StartHorizonDlg;
                invVerschaltungCallback = ShowInvVerschaltung;
                systemCheckCallback = ShowSystemCheck;
                newProjectCallback = New3DVisuProject;
                saveProjectCallback = PremiumProjectSave;
                saveProjectAsCallback = PremiumProjectSaveAs;
                minimizeHostCallback = StartMinimizeHost;
                checkPvModuleInDbCallback = StartCheckPvModuleInDb;
                show3DHelpCallback = StartShow3DHelp;

                // Keeps a module chosen in an earlier session; only an empty ID falls back to the
                // prototype module.
                if(selectedPvModuleId.Equals(Guid.Empty))
                {
                    selectedPvModuleId = ProgramInfo.PrototypePvModule;
                }
                P0 = handle;
                P1 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(pvModuleDlgCallback);
                P2 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(horizonDlgCallback);
                P3 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(invVerschaltungCallback);
                P4 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(systemCheckCallback);
                P5 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(newProjectCallback);
                P6 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(saveProjectCallback);
                P7 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(saveProjectAsCallback);
                P8 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(minimizeHostCallback);
                P9 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(checkPvModuleInDbCallback);
                P10 = System.Runtime.InteropServices.Marshal.GetFunctionPointerForDelegate(show3DHelpCallback);

                // Project data is written for the native side before the library loads, so it is
                // in place when the load entry runs; a failed load afterwards still returns false.
                Visu3DXmlWriter.ProjectDataToVisu3D();

                string dllName = HiddenStrings.HiddenStringTable.Get(74370);
                libraryHandle = NativeMethods.LoadLibrary(dllName);

                if (libraryHandle == IntPtr.Zero)
                {
                    return false;
                }
                bool istDemo;
                KsModel ksModel;

                istDemo = false;
                ksModel = new KsModel(
                QuareTix.PV.Main.ProgramConfiguration.ProgramInfo.DomainPv);

                // An unregistered licence starts the 3D view in demo mode.
                if (!ksModel.IsRegistered)
                {
                    istDemo = true;
                }

                // The quality flag depends only on whether a file named in the string table
                // exists.
                bool quality = File.Exists(HiddenStrings.HiddenStringTable.Get(74410));
                IntPtr procAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74432));
                DelegateFunctionalityLoad delegateFunctionalityLoad = (DelegateFunctionalityLoad)System.Runtime.InteropServices.Marshal.GetDelegateForFunctionPointer(procAddress,
                    typeof(DelegateFunctionalityLoad));
            
                // The StringBuilder capacities (15 for the culture, 1055 for each path) set the
                // buffer sizes marshalled as ANSI strings; an English UI culture, for example,
                // passes its three-letter name "eng".
                delegateFunctionalityLoad(
                    P0,
                    P1,
                    P2,
                    P3,
                    P4,
                    P5,
                    P6,
                    P7,
                    P8,
                    P9,
                    P10,
                    new StringBuilder(Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName,15),
                    new StringBuilder(ConfigInfo.IniPath, 1055), //path ini-file
                    new StringBuilder(ConfigInfo.Visu3DDir, 1055), //path temp-dir
                    new StringBuilder(ModelClass.Instance.FileName, 1055),//path to projfile
                    istDemo, istResultLogger, quality);

                return true;
            }
            catch (Exception e)
            {
                // Any failure during setup shows its message and reports false; Start3D then still
                // unloads the library in its finally block.
                System.Windows.Forms.MessageBox.Show(e.Message);
                return false;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static AlsavexShowHelp CreateShowHelp(string id) => new AlsavexShowHelp(sender => new ConfigController().ShowHelp(id));

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool ShowHorizonDialog()
        {
            FormUcHost horizonForm = new FormUcHost { Text = Resources.RS_Horizontlinie, OnShowHelp = CreateShowHelp((ProgramConfiguration.HelpIDs.PVFieldVerschattung)) };
            var points = ModelClass.Instance.PVModule.Visu3DHorizon.HorizonPoints;
            // The dialog edits a copy, so cancelling leaves the model's horizon points unchanged.
            Dictionary<int, int> horizonPoints = new Dictionary<int, int>(points);

            HorizonPresenter horizonPresenter = new HorizonPresenter(horizonPoints, ModelClass.Instance.Meteo.GeometricData);
            GUI.UserControls.Horizon horizonUserControl = new GUI.UserControls.Horizon(horizonPresenter)
            {
                Dock = DockStyle.Fill,
                Margin = new Padding(3, 10, 3, 3)
            };

            horizonForm.AddUserControl(horizonUserControl);

            if (horizonForm.ShowDialog() == DialogResult.OK)
            {
                // On OK the model gets another fresh copy, so it shares no dictionary with the
                // presenter that edited it.
                ModelClass.Instance.PVModule.Visu3DHorizon.HorizonPoints = new Dictionary<int, int>(horizonPoints);
            }
            else
            {
                return false; //cancel clicked
            }
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static int Start3D(bool resultLogger, IntPtr handle)
        {
            // -1 is returned when initialisation fails or the native window throws; otherwise the
            // native result is passed through.
            int result = -1;
            try
            {
                if (!Initialize(resultLogger, handle))
                {
                    return result;
                }
                try
                {
                    // Copies the module list before the native window opens.
                    ModelClass.Instance.PVModule.CopyListe();
                    IsSaved = false;
                    result = StartVisu3DMainwindow();
                    return result;
                }
                catch (Exception e)
                {
                    System.Windows.Forms.MessageBox.Show(e.Message);
                    return result;
                }
            }
            finally
            {
                // Runs on every path, including a failed Initialize, so the handle is always zero
                // after Start3D returns.
                UnloadVisual3Ddll();
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool StartHorizonDlg()
        {
            // Each callback from the native side resets the floating-point control word before it
            // runs managed dialogs or calculations.
            ResetFloatingPointControl();
            Verschattung verschattung = ModelClass.Instance.PVModule.Visu3DHorizon;
            Visual3DXmlReader.HorizonFromVisu3D(); //the horizon was probably changed by 3Dvisu -> overtake the changes
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            if (!ShowHorizonDialog())
            {
                return false;
            }

            // A horizon with no points gets one zero point, placed according to the site's
            // hemisphere, before it is converted for calculation and written back for the 3D view.
            if (verschattung.HorizonPoints.Count == 0)
            {
                verschattung.AddZeroPoint(ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
            }
            var horizonList = new HorizontBerechnung().HorizonForCalculation(verschattung.HorizonPoints);

            Visu3DXmlWriter.HorizonToVisu3D(horizonList);
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool StartPvModuleDlg()
        {
            ResetFloatingPointControl();
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;

            PVDBViewLoader pVDBViewLoader = new PVDBViewLoader();
            
            // Opens the module selection preselected on the last chosen module; null means nothing
            // was picked.
            IProduct iproductResult = pVDBViewLoader.LoadPvModuleViewPremium(selectedPvModuleId);
            if (iproductResult != null)
            {
                KsViewLoader loader = new KsViewLoader(QuareTix.PV.Main.ProgramConfiguration.ProgramInfo.DomainPv);

                // The licence dialog is checked with the chosen module's company against three
                // allowed company IDs; a false result discards the selection and leaves the stored
                // ID unchanged.
                bool flg = loader.ShowDemoPvModuleDlg(iproductResult._Company.ID,
                    new[] { DBProductTypeInfo.UtilityCompanyId, DBProductTypeInfo.PvCompanyId, DBProductTypeInfo.PvCompanyId1 });
                if (!flg)
                {
                    return false;
                }
            }

            if (iproductResult != null)
            {
                // Only a confirmed selection updates the remembered ID and is written out for the
                // 3D view.
                selectedPvModuleId = iproductResult.ID;
                Visu3DXmlWriter.ModuleToVisu3D(iproductResult as Products_PVModule);
            }

            return iproductResult != null;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool StartCheckPvModuleInDb(string modulGUID)
        {
            // The native side passes the module ID as text; new Guid throws FormatException on a
            // malformed string, and that exception is not caught here.
            Guid guid = new Guid(modulGUID);
            using (PvModuleService pvModuleService = new PvModuleService())
            {
                Products_PVModule productName = pvModuleService.GetPvModuleFromId(guid);
                return productName != null;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool ShowInvVerschaltung()
        {
            // The global error bar is swapped for the dialog's own bar and restored on OK, on
            // cancel and on an exception.
            IErrorBar currentErrorBar = ErrorController.Instance.ErrorBar;
            try
            {
                ResetFloatingPointControl();

                FormUcHost invForm = new FormUcHost { Text = Resources.RS_Wechselrichter };

                UcErrorBar localErrorBar = new UcErrorBar();
                // While the dialog is open, ErrorController enables or disables its OK button.
                ErrorController.Instance.OkEnabled = invForm;
                ErrorController.Instance.ErrorBar = localErrorBar;

                //input to verschaltung dto
                var pvModuleAreaListeVerschaltungAndPvModult = new Visual3DXmlReader().Read3DAndImportToWiring();
                // The wiring and module areas read from the 3D data are also put in static holders
                // on OnGridUeberpruefung for the duration of the dialog.
                OnGridUeberpruefung.Tmp3dListOfVerschaltungen = pvModuleAreaListeVerschaltungAndPvModult.vsListe;
                OnGridUeberpruefung.Tmp3dListOfModulAreas = pvModuleAreaListeVerschaltungAndPvModult.areaList;
                
                var inv = new ucInverters(Resources.RS_Wechselrichter);
                invForm.AddUserControl(localErrorBar);
                localErrorBar.Dock = DockStyle.Bottom;
                invForm.AddUserControl(inv);
                inv.LoadPage(pvModuleAreaListeVerschaltungAndPvModult.areaList, pvModuleAreaListeVerschaltungAndPvModult.vsListe);

                if (invForm.ShowDialog() == DialogResult.OK)
                {
                    ErrorController.Instance.OkEnabled = null;
                    ErrorController.Instance.ErrorBar = currentErrorBar;

                    // After OK the edited wiring goes back to the 3D view, and the writer's result
                    // becomes the callback's result.
                    return Visu3DXmlWriter.VerschaltungToVisu3D(pvModuleAreaListeVerschaltungAndPvModult);
                }
                ErrorController.Instance.OkEnabled = null;
                ErrorController.Instance.ErrorBar = currentErrorBar;
                return false;
            }
            catch (Exception)
            {
                ErrorController.Instance.OkEnabled = null;
                ErrorController.Instance.ErrorBar = currentErrorBar;
                // Rethrows to the caller after restoring the error bar, so the error still reaches
                // the native side's call.
                throw;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool ShowSystemCheck()
        {
            ResetFloatingPointControl();
            Cursor.Current = System.Windows.Forms.Cursors.Default;
            var pvModuleAreaListeVerschaltungAndPvModult = new Visual3DXmlReader().Read3DAndImportToWiring();
            Cursor.Current = System.Windows.Forms.Cursors.Default;

            // With no wiring there is nothing to check; true is returned without opening a dialog.
            if (pvModuleAreaListeVerschaltungAndPvModult.vsListe.Count == 0)
            {
                return true;
            }
            else
            {
                // The check dialog opens on the first connected module area of the first wiring
                // entry; it returns true whatever the dialog result.
                FormVSUeberpruefung vsUeberpruefung = new FormVSUeberpruefung(pvModuleAreaListeVerschaltungAndPvModult.vsListe, pvModuleAreaListeVerschaltungAndPvModult.vsListe[0].ConnectedModulAreaIDs[0], pvModuleAreaListeVerschaltungAndPvModult.areaList);
                vsUeberpruefung.ShowDialog();
                return true;
            }

        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool New3DVisuProject()
        {
            // Does nothing besides resetting the control word and reporting success.
            ResetFloatingPointControl();

            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool PremiumProjectSave()
        {
            // The licence dialog can stop the save before any data is touched.
            if (!IsAvailable())
            {
                return false;
            }

            ResetFloatingPointControl();
            string fileName = ModelClass.Instance.FileName;
            Visual3DXmlReader reader = new Visual3DXmlReader();

            // A project that was never saved has no file name, so saving falls through to Save As.
            if (fileName == null)
            {
                return PremiumProjectSaveAs();
            }

            // A file name with the suffix from the string table is cleared and saved under a new
            // name chosen in Save As.
            if (fileName.EndsWith(HiddenStrings.HiddenStringTable.Get(74456)))
            {
                ModelClass.Instance.FileName = null;
                return PremiumProjectSaveAs();
            }

            Visual3DViewLoader.IsSaved = true;
            // A named but missing file also goes to Save As.
            if (File.Exists(fileName))
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                try
                {
                    try
                    {
                        // The native export runs first so the 3D data is current before the reader
                        // imports it into the model and the project is written.
                        IntPtr procAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74472));
                        DelegateDataExchange delegateDataExchange = (DelegateDataExchange)Marshal.GetDelegateForFunctionPointer(
                            procAddress,
                            typeof(DelegateDataExchange));
                        delegateDataExchange();
                        reader.Read3DAndImportToPVSOL();
                        Save.SaveProject(fileName);
                    }
                    catch (Exception)
                    {
                        // If export, import or writing fails, the file name is cleared and the
                        // user is asked for a new location.
                        ModelClass.Instance.FileName = null;
                        return PremiumProjectSaveAs();
                    }
                }
                finally
                {
                    Cursor.Current = System.Windows.Forms.Cursors.Default;
                }
            }
            else
            {
                return PremiumProjectSaveAs();
            }
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool PremiumProjectSaveAs()
        {
            if (!IsAvailable())
            {
                return false;
            }

            ResetFloatingPointControl();
            bool fileSelected = false;
            string fileName = ModelClass.Instance.FileName;
            // IsSaved becomes true on entry, whatever the outcome of the dialog and export below.
            Visual3DViewLoader.IsSaved = true;
            Visual3DXmlReader reader = new Visual3DXmlReader();

            // Repeats the file dialog until the chosen file is absent or can be opened for read
            // and write; an empty result ends the save with false.
            while (!fileSelected)
            {
                SerializationManager serializationManager = new SerializationManager();
                fileName = serializationManager.SaveFile(serializationManager.ProjFilter);
                if (fileName.IsEmpty())
                {
                    return false;
                }
                if (File.Exists(fileName))
                {
                    try
                    {
                        // Opening an existing file for ReadWrite checks that it is writable; a
                        // read-only or locked file throws and shows the message below.
                        using (FileStream stream = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite))
                        {
                            if (!stream.CanWrite)
                            {
                                MessageBox.Show(Resources.DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort);
                                // continue restarts the loop once the stream has been disposed.
                                continue;
                            }
                        }
                    }
                    catch (Exception)
                    {
                        MessageBox.Show(Resources.DieDateiIstSchreibgeschuetztBitteWaehlenSieEinenAnderenSpeicherort);
                        continue;
                    }
                }
                fileSelected = true;
            }

            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            try
            {
                try
                {
                    // Same export, import and write sequence as in PremiumProjectSave, but through
                    // its own entry from the string table; any failure returns false and keeps the
                    // old file name.
                    IntPtr procAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74504));
                    DelegateDataExchange delegateDataExchange = (DelegateDataExchange)Marshal.GetDelegateForFunctionPointer(
                        procAddress,
                        typeof(DelegateDataExchange));
                    delegateDataExchange();
                    reader.Read3DAndImportToPVSOL();
                    Save.SaveProject(fileName);
                }
                catch (Exception)
                {
                    return false;
                }

                // The model's file name changes only after a successful write, and the native side
                // is then given the new path in a buffer of 1055 characters.
                ModelClass.Instance.FileName = fileName;
                IntPtr projFileProcAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74536));
                DelegateProjFileChanged delegateProjFileChanged = (DelegateProjFileChanged)Marshal.GetDelegateForFunctionPointer(
                    projFileProcAddress,
                    typeof(DelegateProjFileChanged));
                delegateProjFileChanged(new StringBuilder(ModelClass.Instance.FileName, 1055));
            }
            finally
            {
                Cursor.Current = System.Windows.Forms.Cursors.Default;
            }
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool StartMinimizeHost()
        {
            // Only sets the window state requested for the main form.
            FormMain.StaticWindowState = FormWindowState.Minimized;
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool StartShow3DHelp(int helpId)
        {
            ConfigController config = new ConfigController();
            // The numeric help ID from the native side is turned into the string key that ShowHelp
            // takes.
            config.ShowHelp(Convert.ToString(helpId));
            return true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool Is3DLoaded()
        {
            return libraryHandle != IntPtr.Zero;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void UnloadVisual3Ddll()
        {
            // Also called by Start3D when loading failed and the handle is already zero; the
            // control word is reset afterwards either way.
            NativeMethods.FreeLibrary(libraryHandle);
            libraryHandle = IntPtr.Zero;
            ResetFloatingPointControl();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void ResetFloatingPointControl()
        {
            // Sets the control-word bits chosen by the 1048575 mask to the MCW_PC value.
            _controlfp(MCW_PC, 1048575);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool IsAvailable()
        {
             bool available;
             KsViewLoader ksViewLoader;

            available = true;
            
            ksViewLoader = new KsViewLoader(QuareTix.PV.Main.ProgramConfiguration.ProgramInfo.DomainPv);
            // The result of the licence dialog replaces the default true.
            available = ksViewLoader.ShowNotAvailableDlg();
                               
            return available;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SetApplState3D(short applState)
        {

            // Does nothing when no library is loaded, so callers need not check first.
            if (!Visual3DViewLoader.Is3DLoaded()) { return; }

            IntPtr procAddress = NativeMethods.GetProcAddress(libraryHandle, HiddenStrings.HiddenStringTable.Get(74576));

            DelegateApplStateChanged delegateApplStateChanged
           = (DelegateApplStateChanged)Marshal.GetDelegateForFunctionPointer(
               procAddress,
               typeof(DelegateApplStateChanged));

            delegateApplStateChanged(applState);
            return;
        }
    }

}
