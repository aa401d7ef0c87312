using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Diagnostics;


namespace QuareTix.Common.Forms
{
    /// <summary>
    /// Статический класс <see cref="WebFunctions"/>
    /// </summary>
    public static class WebFunctions
    {
        /// <summary>
        /// Открывает Url в браузере по умолчанию
        /// </summary>
        /// <param name="url">Ссылка</param>
        public static void OpenUrl(string url)
        {
            try
            {
                Process.Start(url);
            }
            catch (Win32Exception ex)
            {
                // Only a Win32Exception with this error code is shown to the user; any other
                // Win32Exception is swallowed silently.
                if (ex.ErrorCode == -2147467259)
                {
                    MessageBox.Show(ex.Message);
                }
            }
            catch (Exception ex)
            {
                // Any other failure starting the URL, such as an empty or null argument, is
                // reported in a message box instead of propagating to the caller.
                MessageBox.Show(ex.Message);
            }
        }
    }
}
