/*
 * A user control that charts monthly consumption split into three groups: the part without load
 * shedding, and the parts shed at priority 1 and priority 2. The constructor stores the model and
 * presenter and then fills the chart at once, so both must be set before fillChartVerbraucher
 * runs. That method builds one row of three values per month, has the presenter turn the rows into
 * a DataTable, and hands it to ChartConfig. A context menu on the chart copies it to the clipboard
 * as a bitmap.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.ProgramConfiguration;


namespace QuareTix.PV.Main.GUI
{
    public partial class ucGesamtVerbrauch : UserControl
    {   
        private VerbrauchModel _model;

        /// <summary>
        /// Colours for the three stacked series; read before InitializeComponent and passed to
        /// ChartConfig.
        /// </summary>
        private Color[] _stackedBarChartPalette;

        private IVerbrauchOffGridPresenter presenter { get; set; }

        ///<summary>
        ///Konstruktor.
        ///</summary>
        public ucGesamtVerbrauch(
              IVerbrauchOffGridPresenter Presenter,
              VerbrauchModel Data)
        {
            
            //farbpalette für drei balken in chart
            _stackedBarChartPalette = ColorsPV.Instance.StackedBarChartPalette;

            InitializeComponent();
            
            // Must follow InitializeComponent, because the child controls it configures exist only
            // after that call.
            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

            //model zum plotten
            _model = Data;

            // Must be assigned before fillChartVerbraucher, which calls presenter.SetDataTable.
            presenter = Presenter;

            //chart auffüllen
            fillChartVerbraucher();
        }


        
        /// <summary>
        /// The number of rows comes from the length of the total consumption list. The other three
        /// lists are read at the same index, so each needs at least that many entries. For example,
        /// 12 months give 12 rows, and row 0 is {KeinPrio[0], Prio1[0], Prio2[0]}.
        /// </summary>
        private void fillChartVerbraucher()
        {
            //liste mit werten
            List<double> myVerbrauch = _model.Verbrauch.MonateInkWh;
            List<double> myKeinPrio = _model.KeinPrio.LastSummeW.MonateInkWh;
            List<double> myPrio1 = _model.Prio1.LastSummeW.MonateInkWh;
            List<double> myPrio2 = _model.Prio2.LastSummeW.MonateInkWh;

            List<double[]> listVerbraucherwerte = new List<double[]>();
            int myMonatIndex = 0;

            foreach (double monat in myVerbrauch)
            {
                double myMonat = (double)monat;
                int myIndex = myMonatIndex++;

                double myWert = myVerbrauch[myIndex];
                double value = myKeinPrio[myIndex];
                double value2 = myPrio1[myIndex];
                double value3 = myPrio2[myIndex];
                
                //werte hinzufügen
                listVerbraucherwerte.Add(new double[] {
                                                       value,
                                                       value2,
                                                       value3 });
            }


            
            DataTable myDataTable = presenter.SetDataTable(listVerbraucherwerte);

                    

            // The order matches the values in each row: first without load shedding, then priority
            // 1, then priority 2.
            string[] mySeries = new string[] {Properties.Resources.RS_KeinLastabwurf, 
                Properties.Resources.RS_Lastabwurf + "<PRIO1>", 
                Properties.Resources.RS_Lastabwurf + "<PRIO2>" };


            new ChartConfig().SetDiagrammVerbraucher(myDataTable,
                                         mySeries,
                                         _chartMonatsverlauf,
                                         _stackedBarChartPalette);
        }

        
        #region Menü

        ///<summary>
        ///aufgabe: chart soll als bild in clipborad abgespeichert werden.
        ///</summary>
        ///<param name="sender">control.</param>
        ///<param name="e">event.</param>
        private void Menu_CopyToClipboard_Click(object sender, EventArgs e)
        {
            //prüfung ob menü über einem chart geöffnet
            if (_menuChartGesamtverbrauch.SourceControl is Chart)
            {
                //memorystram erstellen
                using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
                {
                    //chart als outputstream laden
                    _chartMonatsverlauf.SaveImage(ms, ChartImageFormat.Bmp);
                    //bitmap aus outputstream erstellen
                    using (Bitmap myBitmap = new Bitmap(ms))
                    {
                        // Runs only if the menu was opened over a Chart. The copied image always
                        // comes from _chartMonatsverlauf, saved as BMP into memory and read back
                        // as a Bitmap.
                        Clipboard.SetImage(myBitmap);
                    }
                }
            }
        }
        #endregion
    }
}
