using System;
using System.Windows.Forms;
using QuareTix.PV.Main.GUI._Presenters;

namespace QuareTix.PV.Main.GUI._Views
{
    /// <summary>View of the tariff calculation progress (TariffPanelForm), driven by TariffPanelPresenter.</summary>
    internal interface ITariffPanelView
    {
        TariffPanelPresenter Presenter { get; set; }

        void Initialize(String message, int size);

        void SetProgress(int percent, String message);

        DialogResult ShowDialog();

        void Close();
    }
}
