/*
 * Groups the rows of a cash flow table: a list of detail positions plus three summary rows for
 * annual, cumulative and cumulative-after-credit cash flow. The constructor creates each summary
 * row empty and gives it its caption from the localized resources, so only the values have to be
 * added later.
 */
using System.Collections.Generic;
using QuareTix.PV.Main.Economy;

namespace QuareTix.PV.Main.Economy
{
    public class CashFlowObject
    {
        public Position CumulativeCashFlow { get; set; }
        public List<Position> Positionsliste { get; set; }
        public Position TotalAnnualCashFlow { get; set; }
        public Position CumulativeCashFlowIncludingCredit { get; set; }

        public CashFlowObject()
        {
            this.Positionsliste = new List<Position>();
            this.TotalAnnualCashFlow = new Position();
            this.TotalAnnualCashFlow.BeschreibenderText = QuareTix.PV.Main.Properties.Resources.RS_JaehrlicherCashFlow;
            this.CumulativeCashFlow = new Position();
            this.CumulativeCashFlow.BeschreibenderText = QuareTix.PV.Main.Properties.Resources.RS_KumulierterCashflow;
            this.CumulativeCashFlowIncludingCredit = new Position();
            this.CumulativeCashFlowIncludingCredit.BeschreibenderText = QuareTix.PV.Main.Properties.Resources.RS_Kumulierter_Cashflow_abzueglich_Kredite;
        }


    }
}
