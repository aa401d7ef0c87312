using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.ProgramConfiguration;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>The settings dialog's company photo, on the program's ini.</summary>
    [Collection("program")]
    public class SettingsDialogPhotoTests
    {
        /// <summary>The settings dialog on an ini whose company photo is no picture: it opens without a photo to clear.</summary>
        [Fact]
        public void SettingsOpenWithAPhotoFileThatIsNoPicture()
        {
            ProgramEnvironment.Model();
            string photo = Path.Combine(Path.GetTempPath(), "PagesTests", Guid.NewGuid().ToString("N") + ".png");
            Directory.CreateDirectory(Path.GetDirectoryName(photo));
            File.WriteAllText(photo, "no picture");
            string before = IniObj.Instance.UserData.Bildpfad;
            IniObj.Instance.UserData.Bildpfad = photo;
            try
            {
                using (var form = new FormSettings(SettingsGroup.UserData))
                {
                    form.Show();
                    Assert.False(form.Controls.Find("cmdClearPhoto", true).Single().Enabled);
                }
            }
            finally
            {
                IniObj.Instance.UserData.Bildpfad = before;
            }
        }
    }
}
