/*
 * Stand-in for the Windows library DLL\Pvsoldll.dll (dialogs, economy calculation, roof editor,
 * import, help and language settings of the native program part), which is not available here.
 * It exports the entry points that QuareTix.PV.Calculation.PvsolDllWrapper declares so that the
 * managed code runs: dialogs and calculations report that nothing was shown or done (0 / false),
 * settings are accepted and ignored.
 * Built by Pvsoldll.targets into libPvsoldll.so; Mono maps the DllImport name to it through
 * QuareTix.PV.Calculation.dll.config.
 */
#define EXPORT __attribute__((visibility("default")))

EXPORT int VerbraucherDialogAufrufen(const char *xmlInputFile, const char *dirFolderAlsavex, const char *dirFolderUser, const char *meteoFile, int isEinzelverbraucher) { return 0; }
EXPORT int LastgangDialogAufrufen(const char *dirFolderAlsavex, const char *dirFolderUser) { return 0; }
EXPORT void SetLanguage_NET(const char *langId) { }
EXPORT int StartEconomyCalculation_NET(const char *xmlEconomyFile, const char *xmlProjectFile, const char *additionalUserDir) { return 0; }
EXPORT void Export2dRoofAsBmp(const char *xmlInputFile, const char *bmpFileName) { }
EXPORT int StartEconomyCalculation_NET_OhneGui(const char *xmlInputFile) { return 0; }
EXPORT int ShowRoofDialog(const char *xmlInputFile) { return 0; }
EXPORT int ImportFromPvsolPro(const char *proFolder, const char *advancedFolder, int isPremium) { return 0; }
EXPORT int SetHelpFile(const char *helpFile) { return 0; }
EXPORT void SetPhysUnitsSet(int unitsSet) { }
EXPORT void SetMaxCountPVModules(int maxValue) { }
