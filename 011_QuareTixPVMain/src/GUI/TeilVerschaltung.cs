using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Wiring part of a wiring box: one 20 px line per MPP tracker of the inverter (tracker,
    /// strings x modules in series) in the colour of its module area, and the sizing factor.
    /// </summary>
    public class TeilVerschaltung : UserControl
    {
        public const int ZeilenHoehe = 20;

        public TeilVerschaltung()
        {
            ModulFeldFarbe = new Dictionary<Guid, Color>();
            Height = 2 * ZeilenHoehe;
        }

        public WrObj WR { get; set; }

        /// <summary>Ratio of generator power to inverter power.</summary>
        public double Dimensionierungsfaktor { get; set; }

        /// <summary>Colour per module area id; areas not in it are drawn in the default colour.</summary>
        public Dictionary<Guid, Color> ModulFeldFarbe { get; set; }

        public EventHandler ClickEvent { get; set; }

        public EventHandler DoubleClickEvent { get; set; }

        /// <summary>Builds the lines from <see cref="WR"/>; needs WR set.</summary>
        public void Load()
        {
            Controls.Clear();
            var top = 0;
            foreach (var mpp in WR.MppListe)
            {
                var line = new Label
                {
                    AutoSize = false,
                    Left = 0,
                    Top = top,
                    Width = Math.Max(Width - 60, 0),
                    Height = ZeilenHoehe,
                    TextAlign = ContentAlignment.MiddleLeft,
                    Text = mpp.GetMPPText(),
                    Font = GuiConfig.Instance.AlsavexFont
                };
                Color color;
                if (ModulFeldFarbe != null && ModulFeldFarbe.TryGetValue(mpp.ModuleAreaID, out color))
                {
                    line.ForeColor = color;
                }
                AddPart(line);
                top += ZeilenHoehe;
            }
            var factor = new Label
            {
                AutoSize = false,
                Left = Math.Max(Width - 60, 0),
                Top = 0,
                Width = 60,
                Height = ZeilenHoehe,
                TextAlign = ContentAlignment.MiddleRight,
                Text = string.Format("{0:0} %", Dimensionierungsfaktor * 100),
                ForeColor = ColorsPV.Instance.HeadersAndDiagram
            };
            AddPart(factor);
            Height = Math.Max(top, 2 * ZeilenHoehe);
        }

        private void AddPart(Control part)
        {
            if (ClickEvent != null) part.Click += ClickEvent;
            if (DoubleClickEvent != null) part.DoubleClick += DoubleClickEvent;
            Controls.Add(part);
        }
    }
}
