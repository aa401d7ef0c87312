// Plain stand-in for the themed controls of the ZaltaVex licensing library's screens (no registry
// serves it): ordinary WinForms controls with the extra properties 006 and 018 set.
using System.Drawing;
using System.Windows.Forms;

namespace ZaltaVex.Licensing.v5 {
	public class SkinnedButton : Button {
		/// <summary>Space between the image and the text.</summary>
		public int ImagePadding {
			get { return Padding.Left; }
			set { Padding = new Padding(value); }
		}

		public bool ShowShadow { get; set; }
	}

	public class SkinnedPanel : Panel {
		public bool ShadowPanel { get; set; }
		public bool Rounded { get; set; }
	}

	public class ThemeLabel : Label {
		public ThemeFont FontTheme { get; set; }
	}

	public class ShadowLabel : ThemeLabel {
		public string[] ThemeKeys { get; set; }
	}

	public class PromptMaskedEdit : MaskedTextBox {
	}

	public class Skin {
		public Color FormBackColor {
			get { return SystemColors.Control; }
		}
	}

	public static class MessageBoxEx {
		public static int Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) {
			return (int)MessageBox.Show(text, caption, buttons, icon);
		}
	}
}
