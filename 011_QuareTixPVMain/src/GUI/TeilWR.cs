using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Inverter;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Inverter part of a wiring box: maker and name of the inverter.
    /// </summary>
    public class TeilWR : UserControl
    {
        public WrObj WR { get; set; }

        public EventHandler ClickEvent { get; set; }

        public EventHandler DoubleClickEvent { get; set; }

        /// <summary>Builds the text from <see cref="WR"/>; needs WR set.</summary>
        public void Load()
        {
            Controls.Clear();
            var dbInverter = WR.Inverter.DbInverter;
            var company = dbInverter.Company != null ? dbInverter.Company.Name + Environment.NewLine : string.Empty;
            var text = new Label
            {
                AutoSize = false,
                Dock = DockStyle.Fill,
                TextAlign = ContentAlignment.MiddleLeft,
                Text = company + dbInverter.Name,
                Font = GuiConfig.Instance.AlsavexFont
            };
            if (ClickEvent != null) text.Click += ClickEvent;
            if (DoubleClickEvent != null) text.DoubleClick += DoubleClickEvent;
            Controls.Add(text);
        }
    }
}
