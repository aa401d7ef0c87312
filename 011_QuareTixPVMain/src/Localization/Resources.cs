namespace QuareTix.PV.Main.Localization
{
    /// <summary>
    /// Label formats of the PV module editor (UserControlPVModuleEdit); the resource file of
    /// this class is absent, so these hold the plainest texts.
    /// </summary>
    internal static class Resources
    {
        internal static string UserControlPVModuleEdit_SetDbGui_UmppV { get { return "{0:N2} V"; } }

        internal static string UserControlPVModuleEdit_SetDbGui_UocV { get { return "{0:N2} V"; } }

        internal static string UserControlPVModuleEdit_SetDbGui_ImppA { get { return "{0:N2} A"; } }

        internal static string UserControlPVModuleEdit_SetDbGui_IscA { get { return "{0:N2} A"; } }

        internal static string UserControlPVModuleEdit_SetDbGui_Eta1000h { get { return "{0:N2} %"; } }

        internal static string UserControlPVModuleEdit_SetDbGui_EtaJ { get { return "{0:N2} %"; } }
    }
}
