/*
 * Maps each license validation code to the message text the user sees, taken from the project's
 * resource strings, so a code returned by the update service can be turned into a readable
 * message.
 */
using System.Collections.Generic;
using QuareTix.PV.Main.UpdateService;
using Properties = QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.ProgramConfiguration.Updater
{
    public static class LicenseMessages
    {
        /// <summary>
        /// The resource strings are read once, when the class is first initialized, so the stored
        /// texts stay in the language active at that moment. Looking up a code with no entry
        /// through the indexer throws KeyNotFoundException.
        /// </summary>
        public static IDictionary<LicenseValidationCode, string> LicenseMessageMap = new Dictionary<LicenseValidationCode, string>
        {
            { LicenseValidationCode.Success, Properties.Resources.RS_LicenseServerMsg_Success},
            { LicenseValidationCode.Undefined, Properties.Resources.RS_LicenseServerMsg_Undefined},
            { LicenseValidationCode.LicenseIsLocked, Properties.Resources.RS_LicenseServerMsg_LicenseIsLocked},
            { LicenseValidationCode.LicenseNotFound, Properties.Resources.RS_LicenseServerMsg_LicenseNotFound},
            { LicenseValidationCode.ContractIsNotValid, Properties.Resources.RS_LicenseServerMsg_ContractIsNotValid},
            { LicenseValidationCode.ContractIsValidButEnds, Properties.Resources.RS_LicenseServerMsg_ContractIsValidButEnds},
            { LicenseValidationCode.LicenseHardwareChanged, Properties.Resources.RS_LicenseServerMsg_LicenseHardwareChanged},
        };
    }
}
