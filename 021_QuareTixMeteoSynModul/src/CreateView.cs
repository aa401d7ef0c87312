/*
 * Hosts the interpolation dialog as a fixed, modal form whose content is driven by an
 * InterpolationPresenter. The constructor hands the form to the presenter before the first
 * ShowView. ShowInterpolation shows the dialog modally and calls ShowView again once it closes.
 * Each time the form becomes visible it re-syncs the presenter to the selected country.
 */
using System;
using System.Windows.Forms;

namespace QuareTix.MeteoSynModul
{
    public partial class CreateView : Form
    {
        private readonly InterpolationPresenter _interpolationPresenter;
        

        public CreateView(InterpolationPresenter interpolationPresenter)
        {
        	_interpolationPresenter = interpolationPresenter;
            InitializeComponent();
            GuiConfigurator.Instance.ConfigureControls(this);
            // The presenter gets its parent form before its culture is set and ShowView runs.
            _interpolationPresenter.SetParent(this);
        	Text = Properties.Resources.CreateView_CreateView_MeteoSyn___Klimadaten_für_neuen_Standort_erzeugen ;
        	_interpolationPresenter.CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture ;
        	_interpolationPresenter.ShowView() ;
        }


        public void CloseCreateForm()
        {
	        this.Close();
        }

        public void RefreshToSelectedCountry()
        {
            _interpolationPresenter.SetToContryHolder();
            _interpolationPresenter.CountrySelected() ;
        }

		public void ShowInterpolation(IWin32Window view)
		{
		    // The help context switches to this dialog before ShowDialog blocks until the form
		    // closes.
		    DomainEvents.Raise(new SetHelpId { Id = "4030" });
			this.ShowDialog(view)	;
            _interpolationPresenter.ShowView();
		}

        public void setWidth(int newWidth)
        {
            var resize = new System.Drawing.Size(newWidth , Height );
            this.MinimumSize = resize;
            this.MaximumSize = resize;
            Width  = Width + newWidth;
        }

        #region Vorgeschriebene Methode für Designerunterstützung

        void CreateView_VisibleChanged(object sender, EventArgs e)
        {
            if (Visible)
            {
                RefreshToSelectedCountry();
            }
        }

		#endregion
    }

}
