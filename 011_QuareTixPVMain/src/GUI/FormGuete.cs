/*
 * Shows a rating dialog in which each score is painted as a horizontal percentage bar into a
 * picture box. The constructor builds the controls and keeps the system configuration and the
 * score object. It then fills the bars once through FormGueteAktu, which asks the score object for
 * each fraction and hands it to DrawBar. With oneArea set, six scores are shown; otherwise only
 * two are drawn, into the first two rows, and the remaining captions are hidden or rewritten.
 * Nothing is redrawn after construction; the OK button closes the form and is kept centred on
 * resize.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
	public class FormGuete : Form
	{
		#region designer

		private readonly AutomaticPvSystem _konfiguration;
		private readonly PunkteAnlagenWr _points;
		private bool _withPointVS;
		private Panel panelTop;
		private TableLayoutPanel tableLayoutPanel1;
		private Panel panel3;
		private Button buttonOk;
		private TableLayoutPanel panelMitte;

		#endregion

		public FormGuete(AutomaticPvSystem aKonfiguration, PunkteAnlagenWr aPoints, bool oneArea)
		{
			// Controls must exist before GuiConfig styles them and before FormGueteAktu writes
			// into their texts and images.
			InitializeComponent();
			GuiConfig.Instance.ConfigureControls(this);
			// die auszuwertenden Parameter uebernehmen
			_konfiguration = aKonfiguration;

			_points = aPoints;
			_withPointVS = oneArea;

			FormGueteAktu();
		}

		private void FormGueteAktu()
		{
			// The caption's resource text must hold a {0} placeholder; this runs before the else
			// branch copies the already formatted text into labelAnz.
			labelDimPfk.Text = string.Format(labelDimPfk.Text, _points.ProzentOptDimFak);

			if ( _withPointVS )
			{
				// Callers passing oneArea as true must supply a PunkteVS here, or this cast throws
				// InvalidCastException.
				var PointsVS = (PunkteVS) _points;
				// Anzahl Wechselrichter
				DrawBar(PointsVS.ProzentAnzahlWR(_konfiguration.GesAnzahlAutomatic), pictureBoxAnzWr);
				// Anzahl WR-Typen
				DrawBar(PointsVS.ProzentAnzahlWRTyp(_konfiguration.AnzahlWrTypen), pictureBoxAnzTypen);
				// Anzahl Verschaltungen
				DrawBar(PointsVS.ProzentAnzahlVerschaltungen(_konfiguration.Count), pictureBoxAnzVS);
				// Dimensionierungsfehler
				DrawBar(PointsVS.ProzentDimFak(_konfiguration, false), pictureBoxPunkteDimFak);
				// Abweichung Anlagenauslegung
				DrawBar(PointsVS.ProzentTeilDim(_konfiguration.DiffTeilDim), pictureBoxPunkteTeilDim);
				// Wirkungegradverluste
				DrawBar(PointsVS.ProzentWirkungsgradverlust(_konfiguration.Wirkungsgradverlust), pictureBoxWgVerlust);
			}
			else
			{
				DrawBar(_points.ProzentDimFak(_konfiguration, false), pictureBoxAnzWr);
				// Wirkungegradverluste
				DrawBar(_points.ProzentWirkungsgradverlust(_konfiguration.Wirkungsgradverlust), pictureBoxAnzTypen);
				// Builds labelAnz from the formatted labelDimPfk text with only its first "4"
				// changed to "1", and labelReine from labelWirkg with every "6" changed to "2".
				labelAnz.Text = new System.Text.RegularExpressions.Regex("4").Replace(labelDimPfk.Text, "1", 1);
				labelReine.Text = labelWirkg.Text.Replace('6', '2');
				label100.Visible = false;
				labelDimPfk.Visible = false;
				label3.Visible = false;
				labelWirkg.Visible = false;
			}
		}

		private void DrawBar(double a, PictureBox b)
		{
			var myBitmap = new Bitmap(b.Width, b.Height);
			using ( var graph = Graphics.FromImage(myBitmap) )
			{
				graph.Clear(Color.White);
				var brushFont = new SolidBrush(ColorsPV.Instance.HeadersAndDiagram);
				// A value of exactly -1 prints "keine Auswertung" instead of a border, bar and
				// percentage.
				if ( a == -1 )
				{
					graph.DrawString("keine Auswertung", GuiConfig.Instance.SmallFont, brushFont, new PointF(35, 1));
				}
				else
				{
					var brushBar = new SolidBrush(ColorsPV.Instance.BorderAndHeaderWiring);
					var brushBorder = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
					var penBorder = new Pen(brushBorder);
					graph.DrawRectangle(penBorder, 4, 0, b.Width - 5, b.Height - 1);
					// Scales the fill by the bar's inner width, so a must be a fraction from 0 to
					// 1 (as the Prozent methods give it): 0.5 on a 206-pixel box fills 100 pixels
					// and reads "50 %"; values above 1 overrun the border.
					graph.FillRectangle(brushBar, 5, 1, Convert.ToInt32(a*(b.Width - 6)), b.Height - 2);
					graph.DrawString(string.Format("{0} %", Math.Round(a*100, 1)), GuiConfig.Instance.SmallFont, brushFont,
						new PointF(35, 2));
					penBorder.Dispose();
					brushBorder.Dispose();
					brushBar.Dispose();
				}
				brushFont.Dispose();
			}
			b.Image = myBitmap;
		}

		#region «formmethods»

		private void OnButtonCloseClick(Object sender, EventArgs e)
		{
			Close();
		}

		private void OnFormGueteResize(Object sender, EventArgs e)
		{
			// Keeps the OK button horizontally centred: a 400-pixel form and an 80-pixel button
			// put it at Left 160.
			buttonOk.Left = Width/2 - buttonOk.Width/2;
		}

		#endregion

		#region windows desinger

		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if ( disposing && ( components != null ) )
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		TableLayoutPanel tableLayoutPanel3;
		Label labelTitle;
		PictureBox pictureBoxLogo;
		Label label2;
		Label label7;
		Label label6;
		Label label1;
		Label label100;
		Label labelDimPfk;
		Label label3;
		Label labelAnz;
		Label labelWirkg;
		Label labelReine;
		PictureBox pictureBoxAnzWr;
		PictureBox pictureBoxAnzTypen;
		PictureBox pictureBoxAnzVS;
		PictureBox pictureBoxPunkteDimFak;
		PictureBox pictureBoxPunkteTeilDim;
		PictureBox pictureBoxWgVerlust;

		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof (FormGuete));
			tableLayoutPanel1 = new TableLayoutPanel();
			panel3 = new Panel();
			label7 = new Label();
			buttonOk = new Button();
			panelTop = new Panel();
			panelMitte = new TableLayoutPanel();
			pictureBoxWgVerlust = new PictureBox();
			pictureBoxPunkteDimFak = new PictureBox();
			pictureBoxAnzVS = new PictureBox();
			pictureBoxAnzWr = new PictureBox();
			pictureBoxPunkteTeilDim = new PictureBox();
			pictureBoxAnzTypen = new PictureBox();
			label1 = new Label();
			labelDimPfk = new Label();
			labelAnz = new Label();
			label3 = new Label();
			labelWirkg = new Label();
			labelReine = new Label();
			label100 = new Label();
			tableLayoutPanel3 = new TableLayoutPanel();
			labelTitle = new Label();
			pictureBoxLogo = new PictureBox();
			label2 = new Label();
			label6 = new Label();
			tableLayoutPanel1.SuspendLayout();
			panel3.SuspendLayout();
			panelTop.SuspendLayout();
			panelMitte.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)( pictureBoxWgVerlust )).BeginInit();
			((System.ComponentModel.ISupportInitialize)( pictureBoxPunkteDimFak )).BeginInit();
			((System.ComponentModel.ISupportInitialize)( pictureBoxAnzVS )).BeginInit();
			((System.ComponentModel.ISupportInitialize)( pictureBoxAnzWr )).BeginInit();
			((System.ComponentModel.ISupportInitialize)( pictureBoxPunkteTeilDim )).BeginInit();
			((System.ComponentModel.ISupportInitialize)( pictureBoxAnzTypen )).BeginInit();
			tableLayoutPanel3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)( pictureBoxLogo )).BeginInit();
			SuspendLayout();
			//
			//  tableLayoutPanel1
			//
			tableLayoutPanel1.BackColor = Color.Transparent;
			resources.ApplyResources(tableLayoutPanel1, "tableLayoutPanel1");
			tableLayoutPanel1.Controls.Add(panel3, 0, 1);
			tableLayoutPanel1.Controls.Add(panelTop, 0, 0);
			tableLayoutPanel1.Name = "tableLayoutPanel1";
			//
			//  panel3
			//
			panel3.Controls.Add(label7);
			panel3.Controls.Add(buttonOk);
			resources.ApplyResources(panel3, "panel3");
			panel3.Name = "panel3";
			//
			//  label7
			//
			resources.ApplyResources(label7, "label7");
			label7.Name = "label7";
			//
			//  buttonOk
			//
			resources.ApplyResources(buttonOk, "buttonOk");
			buttonOk.DialogResult = DialogResult.OK;
			buttonOk.Name = "buttonOk";
			buttonOk.UseVisualStyleBackColor = true;
			buttonOk.Click += OnButtonCloseClick;
			//
			//  panelTop
			//
			panelTop.Controls.Add(panelMitte);
			resources.ApplyResources(panelTop, "panelTop");
			panelTop.Name = "panelTop";
			//
			//  panelMitte
			//
			resources.ApplyResources(panelMitte, "panelMitte");
			panelMitte.Controls.Add(pictureBoxAnzVS, 2, 4);
			panelMitte.Controls.Add(pictureBoxPunkteDimFak, 2, 5);
			panelMitte.Controls.Add(pictureBoxPunkteTeilDim, 2, 6);
			panelMitte.Controls.Add(pictureBoxWgVerlust, 2, 7);
			panelMitte.Controls.Add(pictureBoxAnzWr, 2, 2);
			panelMitte.Controls.Add(pictureBoxAnzTypen, 2, 3);
			panelMitte.Controls.Add(label1, 1, 1);
			panelMitte.Controls.Add(labelAnz, 1, 2);
			panelMitte.Controls.Add(labelReine, 1, 3);
			panelMitte.Controls.Add(label100, 1, 4);
			panelMitte.Controls.Add(labelDimPfk, 1, 5);
			panelMitte.Controls.Add(label3, 1, 6);
			panelMitte.Controls.Add(labelWirkg, 1, 7);
			panelMitte.Name = "panelMitte";
			//
			//  pictureBoxWgVerlust
			//
			resources.ApplyResources(pictureBoxWgVerlust, "pictureBoxWgVerlust");
			pictureBoxWgVerlust.Name = "pictureBoxWgVerlust";
			pictureBoxWgVerlust.TabStop = false;
			//
			//  pictureBoxPunkteDimFak
			//
			resources.ApplyResources(pictureBoxPunkteDimFak, "pictureBoxPunkteDimFak");
			pictureBoxPunkteDimFak.Name = "pictureBoxPunkteDimFak";
			pictureBoxPunkteDimFak.TabStop = false;
			//
			//  pictureBoxAnzVS
			//
			resources.ApplyResources(pictureBoxAnzVS, "pictureBoxAnzVS");
			pictureBoxAnzVS.Name = "pictureBoxAnzVS";
			pictureBoxAnzVS.TabStop = false;
			//
			//  pictureBoxAnzWr
			//
			resources.ApplyResources(pictureBoxAnzWr, "pictureBoxAnzWr");
			pictureBoxAnzWr.Name = "pictureBoxAnzWr";
			pictureBoxAnzWr.TabStop = false;
			//
			//  pictureBoxPunkteTeilDim
			//
			resources.ApplyResources(pictureBoxPunkteTeilDim, "pictureBoxPunkteTeilDim");
			pictureBoxPunkteTeilDim.Name = "pictureBoxPunkteTeilDim";
			pictureBoxPunkteTeilDim.TabStop = false;
			//
			//  pictureBoxAnzTypen
			//
			resources.ApplyResources(pictureBoxAnzTypen, "pictureBoxAnzTypen");
			pictureBoxAnzTypen.Name = "pictureBoxAnzTypen";
			pictureBoxAnzTypen.TabStop = false;
			//
			//  label1
			//
			resources.ApplyResources(label1, "label1");
			panelMitte.SetColumnSpan(label1, 2);
			label1.Name = "label1";
			//
			//  labelDimPfk
			//
			resources.ApplyResources(labelDimPfk, "labelDimPfk");
			labelDimPfk.Name = "labelDimPfk";
			//
			//  labelAnz
			//
			resources.ApplyResources(labelAnz, "labelAnz");
			labelAnz.Name = "labelAnz";
			//
			//  label3
			//
			resources.ApplyResources(label3, "label3");
			label3.Name = "label3";
			//
			//  labelWirkg
			//
			resources.ApplyResources(labelWirkg, "labelWirkg");
			labelWirkg.Name = "labelWirkg";
			//
			//  labelReine
			//
			resources.ApplyResources(labelReine, "labelReine");
			labelReine.Name = "labelReine";
			//
			//  label100
			//
			resources.ApplyResources(label100, "label100");
			label100.Name = "label100";
			//
			//  tableLayoutPanel3
			//
			resources.ApplyResources(tableLayoutPanel3, "tableLayoutPanel3");
			tableLayoutPanel3.Controls.Add(labelTitle, 1, 0);
			tableLayoutPanel3.Controls.Add(pictureBoxLogo, 2, 0);
			tableLayoutPanel3.Controls.Add(label2, 1, 1);
			tableLayoutPanel3.Controls.Add(label6, 1, 2);
			tableLayoutPanel3.Name = "tableLayoutPanel3";
			//
			//  labelTitle
			//
			resources.ApplyResources(labelTitle, "labelTitle");
			labelTitle.Name = "labelTitle";
			//
			//  pictureBoxLogo
			//
			resources.ApplyResources(pictureBoxLogo, "pictureBoxLogo");
			pictureBoxLogo.Name = "pictureBoxLogo";
			pictureBoxLogo.TabStop = false;
			//
			//  label2
			//
			resources.ApplyResources(label2, "label2");
			label2.Name = "label2";
			//
			//  label6
			//
			resources.ApplyResources(label6, "label6");
			label6.Name = "label6";
			//
			//  FormGuete
			//
			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Dpi;
			Controls.Add(tableLayoutPanel1);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			Name = "FormGuete";
			ShowIcon = false;
			ShowInTaskbar = false;
			Resize += OnFormGueteResize;
			tableLayoutPanel1.ResumeLayout(false);
			panel3.ResumeLayout(false);
			panel3.PerformLayout();
			panelTop.ResumeLayout(false);
			panelMitte.ResumeLayout(false);
			panelMitte.PerformLayout();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxWgVerlust ) ).EndInit();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxPunkteDimFak ) ).EndInit();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxAnzVS ) ).EndInit();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxAnzWr ) ).EndInit();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxPunkteTeilDim ) ).EndInit();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxAnzTypen ) ).EndInit();
			tableLayoutPanel3.ResumeLayout(false);
			tableLayoutPanel3.PerformLayout();
			( (System.ComponentModel.ISupportInitialize)( pictureBoxLogo ) ).EndInit();
			ResumeLayout(false);
		}

		#endregion
	}
}
