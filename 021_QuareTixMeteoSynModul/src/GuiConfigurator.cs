using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
	/// <summary>
	/// Konfiguriert die Oberfläche bezüglich Farben und Schriftgrössen.
	/// Diese Einstellungen können in einer zentralen Instantz vorgenommen werden und sind in der gesamten Application verfügbar.
	/// </summary>
	public class GuiConfigurator : IGuiConfigurator
	{

		/// <summary>
		/// Lazily created singleton; the creation is not locked.
		/// </summary>
		private static GuiConfigurator cc;

		public static GuiConfigurator Instance
		{
			get
			{
				return cc ?? (cc = new GuiConfigurator());
			}
		}

		/// <summary>
		/// Returns the cached instance, which is still null until Instance has been read once.
		/// </summary>
		public IGuiConfigurator GuiConfigInterface
		{
			get { return cc; }
		}

		#region Colors
		public Color BackColor
		{
			get { return Properties.Settings.Default.BackColor; }
		}

		public Color LightGrey
		{
			get { return Properties.Settings.Default.LightGrey; }
		}

		public Color DarkBlue
		{
			get { return Properties.Settings.Default.DarkBlue; }
		}
		#endregion

		#region Fonts

		private Font bigFont, boldFont, smallFont, alsavexFont;

		/// <summary>
		/// Each font getter creates its Font once and returns that shared instance on every read;
		/// the controls that receive it do not own it.
		/// </summary>
		public Font BigFont
		{
			get { return bigFont ?? (bigFont = new System.Drawing.Font("Tahoma", 12, FontStyle.Bold)); }
		}

		public Font BoldFont
		{
			get
			{

				var f = boldFont ?? (boldFont = new System.Drawing.Font("Tahoma", 8, FontStyle.Bold));
				return f;
			}
		}

		public CultureInfo CurrentCulture { get; set; }
    
		public Font SmallFont
		{
			get
			{

				var f = smallFont ?? (smallFont = new System.Drawing.Font("Tahoma", 7));
				return f;
			}
		}

		public Font ALSAVEXFont
		{
			get
			{

				var f = alsavexFont ?? (alsavexFont = new System.Drawing.Font("Tahoma", 8));
				return f;
			}
		}

		#endregion

		#region GetAllControls
		/// <summary>
		/// Gets all controls.
		/// </summary>
		/// <param name="root">The root.</param>
		/// <returns>all child controls.</returns>
		public IEnumerable<Control> GetAllControls(Control root)
		{
			foreach (Control control in root.Controls)
			{
				foreach (Control child in GetAllControls(control))
				{
					yield return child;
				}
			}
			yield return root;
		}

		#endregion

		#region ConfigControl


		/// <summary>
		/// Configures the control.
		/// Allgemeine Konfiguration der Steuerelemenete für die gesamte Application.
		/// </summary>
		/// <param name="c">The control.</param>
		public void ConfigureControl(Control c)
		{

			if (c is Button)
			{
				var b = (Button)c;
				b.FlatStyle = FlatStyle.Standard;
				b.BackColor = Properties.Settings.Default.BackColor;
				b.Cursor = Cursors.Hand;
				b.Font = ALSAVEXFont;
				b.Height = 25;
				// The image is placed beside the text only when the button has both.
				if (b.Text != String.Empty && b.Image != null)
				{
					b.TextImageRelation = TextImageRelation.ImageBeforeText;
				}

			}



			if (c is CheckBox)
			{
				var c4 = c as CheckBox;
				c4.Font = ALSAVEXFont;

			}

			if (c is ComboBox)
			{
				var c3 = c as ComboBox;
				c3.DropDownStyle = ComboBoxStyle.DropDownList;
				c3.FlatStyle = FlatStyle.Standard;
				c3.Font = ALSAVEXFont;

			}

			if (c is ContextMenuStrip)
			{
				var c6 = c as ContextMenuStrip;
				c6.Font = ALSAVEXFont;

			}

			if (c is GroupBox)
			{
				var c7 = c as GroupBox;
				c7.Font = ALSAVEXFont;
				c7.BackColor = Properties.Settings.Default.BackColor;
				c7.FlatStyle = FlatStyle.Standard;
			}

			if (c is DataGridView)
			{
				var dgv = c as DataGridView;
				dgv.BackgroundColor = Properties.Settings.Default.BackColor;
				dgv.BorderStyle = BorderStyle.None;
				dgv.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
				dgv.RowHeadersDefaultCellStyle.SelectionBackColor = Properties.Settings.Default.LightGrey;
				dgv.RowHeadersDefaultCellStyle.BackColor = Properties.Settings.Default.LightGrey;
				dgv.RowHeadersDefaultCellStyle.ForeColor = Properties.Settings.Default.DarkBlue;
				dgv.RowHeadersDefaultCellStyle.SelectionForeColor = Properties.Settings.Default.DarkBlue;
				dgv.AlternatingRowsDefaultCellStyle.SelectionBackColor = Properties.Settings.Default.SelectionBlue;
				dgv.AlternatingRowsDefaultCellStyle.BackColor = Properties.Settings.Default.LightGrey;
				dgv.RowHeadersDefaultCellStyle.ForeColor = Properties.Settings.Default.DarkBlue;
				dgv.AlternatingRowsDefaultCellStyle.SelectionForeColor = Properties.Settings.Default.DarkBlue;
				dgv.EnableHeadersVisualStyles = false;
				dgv.Font = ALSAVEXFont;
				dgv.DefaultCellStyle.SelectionBackColor = Properties.Settings.Default.SelectionBlue;
				dgv.DefaultCellStyle.SelectionForeColor = Color.Black;
				dgv.CellBorderStyle = DataGridViewCellBorderStyle.None;
				dgv.ColumnHeadersDefaultCellStyle.SelectionBackColor = Properties.Settings.Default.LightGrey;
				dgv.ColumnHeadersDefaultCellStyle.BackColor = Properties.Settings.Default.LightGrey;
				dgv.ColumnHeadersDefaultCellStyle.ForeColor = Properties.Settings.Default.DarkBlue;
				dgv.ColumnHeadersDefaultCellStyle.SelectionForeColor = Properties.Settings.Default.DarkBlue;
				dgv.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised;




			}

			if (c is Label)
			{
				var c11 = (Label)c;
				c11.Font = ALSAVEXFont;

				// Label roles are picked by control name: "HeaderLabel" exactly, or names
				// beginning with "ProgLabel" or "SmallLabel".
				if (c11.Name == "HeaderLabel")
				{
					c11.ForeColor = Properties.Settings.Default.DarkBlue;
					c11.Font = BigFont;
				}


				if (c11.Name.StartsWith("ProgLabel"))
				{
					c11.Font = BoldFont;
					c11.ForeColor = Properties.Settings.Default.DarkBlue;
				}

				if (c11.Name.StartsWith("SmallLabel"))
				{
					c11.Font = SmallFont;
				}


			}

			if (c is LinkLabel)
			{
				var c1 = (LinkLabel)c;
				c1.Font = SmallFont;
				c1.LinkColor = Properties.Settings.Default.DarkBlue;
			}


			if (c is NewProgressBar)
			{
				var pb = c as NewProgressBar;
				
				pb.BrushColor = Properties.Settings.Default.ProgressbarColor;
			}




			if (c is Panel)
			{
				var p = (Panel)c;
				if (p.Name.StartsWith("SelPanel"))
				{
					p.BackColor = Properties.Settings.Default.LightBlue;
				}

				if (p.Name == "BottomPanel")
				{
					p.BackColor = Properties.Settings.Default.LightGrey;
				}
				
			}

			if (c is RadioButton)
			{
				var rb = c as RadioButton;
				rb.Font = ALSAVEXFont;
			}

			if (c is TabPage)
			{
				var tp = c as TabPage;
				tp.UseVisualStyleBackColor = false;
				{
					tp.BackColor = Properties.Settings.Default.BackColor;
					tp.Font = ALSAVEXFont;
				}
			}

			if (c is TabControl)
			{

				var c8 = c as TabControl;
				c8.BackColor = Properties.Settings.Default.BackColor;
				c8.Font = ALSAVEXFont;


			}

			if (c is TextBox)
			{
				var c9 = c as TextBox;
				c9.Font = ALSAVEXFont;
			}

			if (c is TreeView)
			{
				var tv = c as TreeView;
				tv.Font = ALSAVEXFont;
				tv.BackColor = Properties.Settings.Default.BackColor;
				tv.BorderStyle = BorderStyle.None;

			}

			if (c is ToolStrip)
			{
				var ts = c as ToolStrip;
				ts.Font = ALSAVEXFont;
				ts.BackColor = Properties.Settings.Default.LightGrey;
			}

			if (c is MenuStrip)
			{
				var ms = c as MenuStrip;
				ms.BackColor = Properties.Settings.Default.MiddleBlue;
				ms.Font = ALSAVEXFont;
			}

			if (c is WebBrowser)
			{
				var wb = c as WebBrowser;
				// Builds the map address from the configured base URL, the two-letter UI language
				// and a trailing slash, then adds the version string as the query part.
				var url = new Uri(Properties.Settings.Default.MapUrl + Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName + "/");
				var querystring = Info.GetVersionString();
				wb.Url = new Uri(url + querystring);
			

				 wb.ScriptErrorsSuppressed = true;
			}

		}

		#endregion

		#region ConfigControls
		/// <summary>
		/// Configures the controls.
		/// </summary>
		/// <param name="control">The control.</param>
		public void ConfigureControls(Control control)
		{
			// The form itself gets its colour and border first; GetAllControls also returns the
			// root, so ConfigureControl runs for it too.
			if (control is Form)
			{
				var f = (Form)control;
				f.BackColor = Properties.Settings.Default.BackColor;
				f.FormBorderStyle = FormBorderStyle.Sizable;
			}

			foreach (var c in GetAllControls(control))
			{
				ConfigureControl(c);
			}
		} 
		#endregion
	}
}
