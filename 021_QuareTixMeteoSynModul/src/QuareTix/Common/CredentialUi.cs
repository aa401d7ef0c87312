/*
 * Wraps the Windows credui functions. They show the standard credential prompt, split a user name
 * into user and domain parts, and confirm whether prompted credentials should be kept. Each
 * wrapper turns the native in/out parameters into .NET strings and bools. It does this through
 * fixed-size StringBuilder buffers and returns the native result code unchanged. The flag enum,
 * info struct and return code enum mirror the native types these calls take and give back.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace QuareTix.Common
{
    public class CredentialUi
    {
        /// <summary>
        /// Each constant is passed both as the StringBuilder capacity and as the size argument of
        /// the native call, so the two always agree.
        /// </summary>
        private const Int32 MAX_USER_NAME = 100;
        private const Int32 MAX_PASSWORD = 100;
        private const Int32 MAX_DOMAIN = 100;

        /// <summary>
        /// VBByRefStr marshals the string by reference, so any change the native side makes to it
        /// is copied back into the ref argument.
        /// </summary>
        [DllImport("credui", EntryPoint = "CredUIPromptForCredentialsW", CharSet = CharSet.Unicode, SetLastError = true)]
        static extern CredUIReturnCodes CredUIPromptForCredentials(
            ref CREDUI_INFO creditUR,
            [MarshalAs(UnmanagedType.VBByRefStr)] ref String targetName,
            IntPtr reserved1,
            int iError,
            StringBuilder userName,
            Int32 maxUserName,
            StringBuilder password,
            Int32 maxPassword,
            ref Int32 iSave,
            CREDUI_FLAGS flags
          );

        [DllImport("credui", EntryPoint = "CredUIParseUserNameW", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern CredUIReturnCodes CredUIParseUserName(
            [MarshalAs(UnmanagedType.VBByRefStr)] ref String userName,
            StringBuilder user,
            Int32 userMaxChars,
            StringBuilder domain,
            Int32 domainMaxChars
            );

        [DllImport("credui", EntryPoint = "CredUIConfirmCredentialsW", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern CredUIReturnCodes CredUIConfirmCredentials(
            [MarshalAs(UnmanagedType.VBByRefStr)] ref String targetName,
            Boolean confirm);
    
        /// <summary>
        /// Releases a GDI object handle, such as a bitmap that can be given to the prompt through
        /// hbmBanner.
        /// </summary>
        [DllImport("Gdi32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern bool DeleteObject(IntPtr hObject);
    
        public static CredUIReturnCodes PromptForCredentials(
            ref CREDUI_INFO creditUI,
            string targetName,
            int netError,
            ref string userName,
            ref string password,
            ref bool save,
            CREDUI_FLAGS flags)
        {
            StringBuilder userNameBuf = new StringBuilder(MAX_USER_NAME);
            StringBuilder passwordBuf = new StringBuilder(MAX_PASSWORD);
            // The native call reads and writes the save check box state as an int, so true goes in
            // as 1 and any nonzero value read back becomes true.
            int iSave = Convert.ToInt32(save);
            // Windows expects cbSize to hold the marshalled size of the structure, so it is filled
            // here rather than left to each caller.
            creditUI.cbSize = Marshal.SizeOf(creditUI);

            CredUIReturnCodes result = CredUIPromptForCredentials(ref creditUI,
                                                      ref targetName,
                                                      IntPtr.Zero,
                                                      netError,
                                                      userNameBuf,
                                                      MAX_USER_NAME,
                                                      passwordBuf,
                                                      MAX_PASSWORD,
                                                      ref iSave,
                                                      flags);

            // Outputs are copied back whatever the result code is, so callers must check the
            // returned code before using userName or password.
            save = Convert.ToBoolean(iSave);
            userName = userNameBuf.ToString();
            password = passwordBuf.ToString();

            return result;
        }

        public static CredUIReturnCodes ParseUserName(
            string userName,
            ref string userPart,
            ref string domainPart)
        {
            StringBuilder userBuf = new StringBuilder(MAX_USER_NAME);
            StringBuilder domainBuf = new StringBuilder(MAX_DOMAIN);

            CredUIReturnCodes result = CredUIParseUserName(ref userName,
                                                userBuf,
                                                MAX_USER_NAME,
                                                domainBuf,
                                                MAX_DOMAIN);

            userPart = userBuf.ToString();
            domainPart = domainBuf.ToString();

            return result;
        }

        public static CredUIReturnCodes ConfirmCredentials(string target, bool confirm)
        {
            // Tells Windows whether credentials from a prompt shown with EXPECT_CONFIRMATION were
            // valid, so it stores or discards them.
            return CredUIConfirmCredentials(ref target, confirm);
        }
    }

    /// <summary>
    /// Values match the native credui flag constants and are combined with bitwise OR.
    /// </summary>
    [Flags]
    public enum CREDUI_FLAGS
    {
        INCORRECT_PASSWORD = 0x1,
        DO_NOT_PERSIST = 0x2,
        REQUEST_ADMINISTRATOR = 0x4,
        EXCLUDE_CERTIFICATES = 0x8,
        REQUIRE_CERTIFICATE = 0x10,
        SHOW_SAVE_CHECK_BOX = 0x40,
        ALWAYS_SHOW_UI = 0x80,
        REQUIRE_SMARTCARD = 0x100,
        PASSWORD_ONLY_OK = 0x200,
        VALIDATE_USERNAME = 0x400,
        COMPLETE_USERNAME = 0x800,
        PERSIST = 0x1000,
        SERVER_CREDENTIAL = 0x4000,
        EXPECT_CONFIRMATION = 0x20000,
        GENERIC_CREDENTIALS = 0x40000,
        USERNAME_TARGET_CREDENTIALS = 0x80000,
        KEEP_USERNAME = 0x100000,
    }

    /// <summary>
    /// Field order and the LPWStr marshalling must match the native CREDUI_INFO layout for the
    /// structure to be read correctly.
    /// </summary>
    public struct CREDUI_INFO
    {
        public int cbSize;
        public IntPtr hwndParent;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string pszMessageText;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string pszCaptionText;
        public IntPtr hbmBanner;
    }

    /// <summary>
    /// Values are Win32 error codes returned by the native calls, and codes not listed come back as
    /// unnamed enum values.
    /// </summary>
    public enum CredUIReturnCodes
    {
        NO_ERROR = 0,
        ERROR_INVALID_PARAMETER = 87,
        ERROR_INSUFFICIENT_BUFFER = 122,
        ERROR_INVALID_FLAGS = 1004,
        ERROR_NOT_FOUND = 1168,
        ERROR_CANCELLED = 1223,
        ERROR_NO_SUCH_LOGON_SESSION = 1312,
        ERROR_INVALID_ACCOUNT_NAME = 1315,
    }

}
