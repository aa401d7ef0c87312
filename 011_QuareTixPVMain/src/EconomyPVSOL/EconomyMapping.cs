/*
 * Turns computed economy results and economy inputs into display text on an EconomyWrapper: value
 * strings, their units, and a per-year cash-flow table. Which constructor builds the instance
 * decides which mapping method can run. The grid constructor supplies the results and model that
 * MapData reads, and the off-grid constructor supplies the model that MapOffGrid reads. MapData
 * takes some values from the EconomyModel captured from the ModelClass singleton at construction
 * and others from the ModelClass passed in. Both methods write into the wrapper they were given
 * and return that same object, so its lists are appended to on every call.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using QuareTix.PV.Main.Economy;
using QuareTix.PV.Calculation;
using QuareTix.Common;

using QuareTix.PV.Main.EconomyOffGrid;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    /// <summary>
    /// Holds one wrapper and one data source and copies formatted values from the source into the
    /// wrapper. It computes no economic figures itself.
    /// </summary>
    public class EconomyMapping
    {
        /// <summary>
        /// Grid results that MapData reads for yield, net present value, payback time and the
        /// per-period cash flows. Only the first constructor assigns it.
        /// </summary>
        private EconomyResults res;
        /// <summary>
        /// Off-grid input and result model, read only by MapOffGrid. Only the second constructor
        /// assigns it.
        /// </summary>
        private EconomyOffGridModel offGridData;
        /// <summary>
        /// Target object that both mapping methods fill and return. Callers pass it in, so its
        /// existing list contents stay in place.
        /// </summary>
        private EconomyWrapper w;
        /// <summary>
        /// EconomyModel taken from ModelClass.Instance when the first constructor runs. MapData
        /// uses it for the period, interest, credit and tax fields.
        /// </summary>
        private EconomyModel data;

        /// <summary>
        /// Grid variant: keeps the wrapper and results and captures the singleton's EconomyModel
        /// into data. MapData needs this constructor, because it dereferences both res and data.
        /// </summary>
        public EconomyMapping(EconomyWrapper aEconomyWrapper, EconomyResults aEconomyResult)
        {
            this.w = aEconomyWrapper;
            this.res = aEconomyResult;
            data = ModelClass.Instance.EconomyModel;

        }

        /// <summary>
        /// Off-grid variant: leaves res and data unassigned, so only MapOffGrid can be called on an
        /// instance built this way.
        /// </summary>
        public EconomyMapping(EconomyWrapper aEconomyWrapper, EconomyOffGridModel aEconomyData)
        {
            this.w = aEconomyWrapper;
            this.offGridData = aEconomyData;
        }


        /// <summary>
        /// Fills the wrapper for a grid-connected system. It writes headline figures, payback,
        /// tariffs, credits, taxes and consumption prices first, then builds the cash-flow table.
        /// Amounts formatted with "{0:0.00}" follow the current culture, and units use the
        /// culture's currency symbol.
        /// </summary>
        public EconomyWrapper MapData(ModelClass Data)
        {
            w.Betrachtungszeitraum.Wert = data.Betrachtungszeitraum.ToInvString();
            // Stored as a fraction and shown as a percentage, so 0.04 becomes 4.00 with two
            // decimals.
            w.Kapitalzins.Wert = string.Format("{0:0.00}", data.Kapitalzins * 100);
            // Reads .Value of the commissioning date, so the project must have a date set before
            // mapping.
            w.InbetriebnahmeDerAnlage.Wert = Data.ProjectData.InbetriebnahmeDatum.Value.ToShortDateString();
            // A true Bruttoangaben selects RS_Ohne and a false one selects RS_Mit.
            w.UmsatzsteuerBerücksichtigen.Wert = data.Bruttoangaben ? Properties.Resources.RS_Ohne : Properties.Resources.RS_Mit;

            w.Betrachtungszeitraum.Unit = Properties.Resources.RS_JahreOhneKlammern;
            w.Kapitalzins.Unit = "%";
            w.Eigenkapitalrendite.Unit = "%";
            w.Amortisationsdauer.Unit = Properties.Resources.RS_JahreOhneKlammern;
            w.Mindestlaufzeit.Unit = Properties.Resources.RS_JahreOhneKlammern;

            w.Einmalzahlungen.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtEinmaligeZahlungen(Data.PVModule.GesamtGeneratorleistung));
            w.Einmalzahlungen.Unit = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;

            w.HatFremdkapital = Data.EconomyModel.HatFremdkapital;

            // The yield is converted from a fraction to percent, so 0.0734 is shown as 7.34.
            w.Eigenkapitalrendite.Wert = string.Format("{0:0.00}", res.Rendite * 100.0);
            w.Eigenkapitalrendite.Unit = "%";

            w.KumulierterCashFlow.Wert = string.Format("{0:0.00}", res.Kapitalwert);
            w.KumulierterCashFlow.Unit = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;
            w.Stromgestehungskosten.Wert = Math.Round(res.Stromgestehungskosten, 2).ToCurrencyString();
            w.Stromgestehungskosten.Unit = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;

            // Stops one short of Count, so the last period result is never added. With 21 entries,
            // 20 values are appended, and with zero entries the loop does not run.
            for (int i = 0; i < res.CashFlow.PeriodenErgebnisse.Count - 1; i++)
            {
                // Uses the cumulative cash flow including credits unless it is exactly zero; in
                // that case the value without credits is used for that year.
                if (res.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlow != 0)
                {
                    w.CashFlowZahlungsfolge.Add(res.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlow);
                }
                else
                {
                    w.CashFlowZahlungsfolge.Add(res.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlowOhneKredite);
                }

            }
            // When payback takes longer than the evaluation period, a "more than" text with the
            // period is shown instead of a number. For example, a period of 20 and a payback of 25
            // gives RS_MehrAls formatted with 20.
            if (res.Amortisationszeit > data.Betrachtungszeitraum)
            {
                w.Amortisationsdauer.Wert = string.Format(Properties.Resources.RS_MehrAls, data.Betrachtungszeitraum);
            }
            else
            {
                // Shows the larger of minimum run time and payback time. For example, a payback of
                // 12.3 and a minimum run time of 15 shows 15.00.
                double am = res.Mindestlaufzeit > res.Amortisationszeit ? res.Mindestlaufzeit : res.Amortisationszeit;
                w.Amortisationsdauer.Wert = string.Format("{0:0.00}", am);
            }

            // Rounded to two places with midpoint away from zero, so 7.125 becomes 7.13. This
            // value comes from the passed model's Results, not from res.
            w.Mindestlaufzeit.Wert = Math.Round(Data.EconomyModel.Results.Mindestlaufzeit, 2, MidpointRounding.AwayFromZero).ToInvString();
            // Assigns the years unit to both fields in one statement, overwriting the unit set
            // earlier.
            w.Mindestlaufzeit.Unit = w.Amortisationsdauer.Unit = Properties.Resources.RS_JahreOhneKlammern;
            w.isKreditlaufzeitLaengerAlsAmortisationsdauer = Data.EconomyModel.isKreditlaufzeitLaengerAlsAmortisationsdauer;

            w.InvestitionskostenProJahr.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtInvestionskosten(Data.PVModule.GesamtGeneratorleistung));
            w.InvestitionskostenProJahr.Unit = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;

            w.InvestitionskostenProKWp.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtInvestionskostenSpezifisch(Data.PVModule.GesamtGeneratorleistung));
            w.InvestitionskostenProKWp.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_kWp);

            w.Foerderungen.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtFoerderungen(Data.PVModule.GesamtGeneratorleistung));
            w.Foerderungen.Unit = data.FoerderungenEinheit;

            // Indexes the first element of the yearly remuneration, so that collection must hold
            // at least one year.
            w.EinspeiseverguetungImErstenJahr.Wert = string.Format("{0:0.00}", Data.EconomyModel.JaehrlicheVerguetung[0].Round(2));
            w.EinspeiseverguetungImErstenJahr.Unit = string.Format("{0}/kWh", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol);


            w.JaehrlicheEinspeiseverguetung.Wert = string.Format("{0:0.00}", Data.EconomyModel.JaehrlicheEinspeiseverguetung.Round(2));
            w.JaehrlicheEinspeiseverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            // Takes the absolute value so a negative own-consumption remuneration is shown as
            // positive: -123.456 becomes 123.46.
            double unit = Data.EconomyModel.JaehrlicheEigenverbrauchsverguetung < 0 ? Data.EconomyModel.JaehrlicheEigenverbrauchsverguetung * -1 : Data.EconomyModel.JaehrlicheEigenverbrauchsverguetung;
            w.JaehrlicheEigenverbrauchsverguetung.Wert = string.Format("{0:0.00}", unit.Round(2));
            w.JaehrlicheEigenverbrauchsverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            w.JaehrlicheErzeugungsverguetung.Wert = string.Format("{0:0.00}", Data.EconomyModel.JaehrlicheErzeugungsverguetung.Round(2));
            w.JaehrlicheErzeugungsverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            w.SpezifischeEinspeiseverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, "kWh");
            w.SpezifischeEigenverbrauchsverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, "kWh");
            w.SpezifischeErzeugungssverguetung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, "kWh");

            w.SummeSonstigeErlöseEinsparungen.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtJaehrlicheErloese(Data.PVModule.GesamtGeneratorleistung));
            w.SummeSonstigeErlöseEinsparungen.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            w.SummeJaehrlicheKosten.Wert = string.Format("{0:0.00}", Data.EconomyModel.GetGesamtJaehrlicheKosten(Data.PVModule.GesamtGeneratorleistung));
            w.SummeJaehrlicheKosten.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            w.SolarElectricityMarketPrice.Wert = string.Format("{0:0.00}", Data.EconomyModel.SolarElectricityMarketPrice);
            w.SolarElectricityMarketPrice.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, "kWh");

            w.JaehrlicheVerguetungAusDirektvermarktung.Wert = string.Format("{0:0.00}", Data.EconomyModel.JaehrlicheVerguetungAusDirektvermarktung);
            w.JaehrlicheVerguetungAusDirektvermarktung.Unit = string.Format("{0}/{1}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol, Properties.Resources.RS_Jahr);

            w.EinsparungAnStromkosten.Wert = string.Format("{0:0.00}", Data.EconomyModel.JaehrlicheEinsparungen[0].Round(2));
            w.EinsparungAnStromkosten.Unit = string.Format("{0}", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol);


            // Each price-change factor is scaled to percent with one decimal, so 0.015 is shown as
            // 1.5.
            w.PreisaenderungsFaktorEinspeiseverguetung.Wert = string.Format("{0:0.0}", Data.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung * 100);
            w.PreisaenderungsFaktorEinspeiseverguetung.Unit = string.Format("{0}/{1}", "kWh", Properties.Resources.RS_Jahr);

            w.PreisaenderungsFaktorEigenverbrauchsverguetung.Wert = string.Format("{0:0.0}", Data.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung * 100);
            w.PreisaenderungsFaktorEigenverbrauchsverguetung.Unit = string.Format("{0}/{1}", "kWh", Properties.Resources.RS_Jahr);

            w.PreisaenderungsFaktorGrundverguetung.Wert = string.Format("{0:0.0}", Data.EconomyModel.PreisaenderungsFaktorGrundverguetung * 100);
            w.PreisaenderungsFaktorGrundverguetung.Unit = string.Format("{0}/{1}", "kWh", Properties.Resources.RS_Jahr);

            //=====Kredit

            if (data.Kredite.Count > 0)
            {
                // Adds one line per credit, with the name and kind (annuity or instalment) in Wert
                // and the borrowed amount as currency in Unit.
                foreach (CreditModel item in data.Kredite)
                {
                    string kreditart;
                    kreditart = item.AnnuitaetenKredit ? Properties.Resources.RS_Annuitaetenkredit : Properties.Resources.RS_Ratenkredit;

                    VisibleText kredit = new VisibleText();
                    kredit.Wert = string.Format("{0} ({1})", item.Kreditname, kreditart);
                    kredit.Unit = item.Fremdkapital.ToCurrencyString();

                    w.Kredite.Add(kredit);
                }
            }

            // Tax rate and depreciation fields are filled only when taxes are considered;
            // otherwise they keep whatever the wrapper already held.
            if (data.Steuern.Steuernberuecksichtigen)
            {
                // The marginal tax rate and depreciation rate are stored as fractions and
                // multiplied by 100 for display.
                w.Steuersatz1.Wert = (data.Steuern.Grenzsteuersatz1 * 100).ToInvString();
                w.Steuersatz1.Unit = "%";

                w.Abschreibungsdauer.Wert = data.Abschreibung.Abschreibungsdauer.ToInvString();
                w.Abschreibungsdauer.Unit = Properties.Resources.RS_JahreOhneKlammern;

                w.Abschreibungsart.Wert = data.GetAbschreibungsArt;

                w.Abschreibungsrate.Wert = ((data.Abschreibung.Abschreibungsrate * 100).ToInvString());
                w.Abschreibungsrate.Unit = "%";
            }

            // The purchase tariff and its price-change factor are mapped only when the system has
            // consumption.
            if (Data.SystemData.HasConsumption)
            {
                // The energy tariff is rounded to four places, which is finer than the two used
                // for the other money values.
                w.Strombezugspreis.Wert = Data.DemandTariffModel.EnergyTariff.Round(4).ToInvString();
                w.Strombezugspreis.Unit = string.Format("{0}/{1}", Data.DemandTariffModel.EnergyTariffUnit, Properties.Resources.RS_Jahr);

                w.StrompreisaenderungsFaktor.Wert = (Data.EconomyModel.StrompreisaenderungsFaktor * 100).ToInvString();
                w.StrompreisaenderungsFaktor.Unit = string.Format("{0}/{1}", "kWh", Properties.Resources.RS_Jahr);
            }
            // The table is marked visible no matter which rows below end up present.
            w.CashFlowTableVisible = true;

            // Copies the period results while again leaving out the last entry, so the table
            // columns line up with CashFlowZahlungsfolge.
            List<PeriodResults> result = new List<PeriodResults>();

            for (int i = 0; i < res.CashFlow.PeriodenErgebnisse.Count - 1; i++)
            {
                result.Add(res.CashFlow.PeriodenErgebnisse[i]);
            }

            // Each row holds one currency string per kept period, in period order.
            w.CashFlowTable.TotalAnnualCashFlow.AddRange(result.Select(a => a.CashFlowNachSteuern.ToCurrencyString()));
            w.CashFlowTable.CumulativeCashFlow.AddRange(result.Select(a => a.KumulierterCashFlowOhneKredite.ToCurrencyString()));

            // The cumulative row including credits is added only when the passed model has at
            // least one credit.
            if (Data.EconomyModel.Kredite.Count > 0)
                w.CashFlowTable.CumulativeCashFlowIncludingCredit.AddRange(result.Select(a => a.KumulierterCashFlow.ToCurrencyString()));

            // Reused for every optional row below; each block creates a new Position before
            // filling it.
            Position pos;

            // Each optional row is added only if at least one period has a non-zero value. If
            // result is empty, TrueForAll returns true and no row is added. Investments appear as
            // their own row only when there are no credits.
            if (Data.EconomyModel.Kredite.Count == 0 && !result.TrueForAll(a => a.SummeInvestitionen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Investitionen;
                pos.AddRange(result.Select(a => a.SummeInvestitionen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            // Rows are appended in the order of these blocks, and that order is the order of
            // Positionsliste.
            if(!result.TrueForAll(a => a.Betriebskosten == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Betriebskosten;
                pos.AddRange(result.Select(a => a.Betriebskosten.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.Verbrauchskosten == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Verbrauchskosten;
                pos.AddRange(result.Select(a => a.Verbrauchskosten.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.SonstigeKosten == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_SonstigeKosten;
                pos.AddRange(result.Select(a => a.SonstigeKosten.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.Einmalzahlungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Einmalzahlungen;
                pos.AddRange(result.Select(a => a.Einmalzahlungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.SummeFoerderungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Foerderungen;
                pos.AddRange(result.Select(a => a.SummeFoerderungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.Abschreibungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Abschreibungen;
                pos.AddRange(result.Select(a => a.Abschreibungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }


            // The own-financing row is considered only when credits exist, which mirrors the
            // investments row that appears only without credits.
            if (Data.EconomyModel.Kredite.Count > 0)
            {
                if(!result.TrueForAll(a => a.Eigenfinanzierung == 0))
                {
                    pos = new Position();
                    pos.BeschreibenderText = Properties.Resources.RS_Eigenfinanzierung;
                    pos.AddRange(result.Select(a => a.Eigenfinanzierung.ToCurrencyString()));
                    w.CashFlowTable.Positionsliste.Add(pos);
                }
            }

            if(!result.TrueForAll(a => a.Einspeiseverguetung == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Einspeiseverguetung;
                pos.AddRange(result.Select(a => a.Einspeiseverguetung.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.Einsparung == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Einsparungen_Strombezugskosten;
                pos.AddRange(result.Select(a => a.Einsparung.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.SonstErloeseEinsparungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_SonstigeErlöseEinsparungen;
                pos.AddRange(result.Select(a => a.SonstErloeseEinsparungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            // The three credit rows do not check whether credits exist. They depend only on
            // whether their values are all zero.
            if(!result.TrueForAll(a => a.SummeKreditzahlungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Kredittilgungen;
                pos.AddRange(result.Select(a => a.SummeKreditzahlungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.SummeKreditzinsen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Kreditzinsen;
                pos.AddRange(result.Select(a => a.SummeKreditzinsen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }

            if(!result.TrueForAll(a => a.AusstehendeKreditzahlungen == 0))
            {
                pos = new Position();
                pos.BeschreibenderText = Properties.Resources.RS_Ausstehende_Kreditzahlungen;
                pos.AddRange(result.Select(a => a.AusstehendeKreditzahlungen.ToCurrencyString()));
                w.CashFlowTable.Positionsliste.Add(pos);
            }                       

            // The before-tax, refund and after-tax rows are added only when taxes are considered,
            // and each still needs a non-zero value in some period.
            if (Data.EconomyModel.Steuern.Steuernberuecksichtigen)
            {
                if(!result.TrueForAll(a => a.ErgebnisVorSteuern == 0))
                {
                    pos = new Position();
                    pos.BeschreibenderText = Properties.Resources.RS_ErgebnisVorSteuern;
                    pos.AddRange(result.Select(a => a.ErgebnisVorSteuern.ToCurrencyString()));
                    w.CashFlowTable.Positionsliste.Add(pos);
                }

                if(!result.TrueForAll(a => a.Steuererstattung == 0))
                {
                    pos = new Position();
                    pos.BeschreibenderText = Properties.Resources.RS_Steuererstattung;
                    pos.AddRange(result.Select(a => a.Steuererstattung.ToCurrencyString())); 
                    w.CashFlowTable.Positionsliste.Add(pos);
                }

                if(!result.TrueForAll(a => a.ErgebnisNachSteuern == 0))
                {
                    pos = new Position();
                    pos.BeschreibenderText = Properties.Resources.RS_ErgebnisNachSteuern;
                    pos.AddRange(result.Select(a => a.ErgebnisNachSteuern.ToCurrencyString()));
                    w.CashFlowTable.Positionsliste.Add(pos);
                }
            }

            return w;
        }

        /// <summary>
        /// Fills the wrapper for an off-grid system from offGridData. An instance from the grid
        /// constructor has no offGridData.
        /// </summary>
        public EconomyWrapper MapOffGrid()
        {
            w.NettoInvestitionskosten.Wert = offGridData.Gesamtkosten.ToCurrencyString();

            // Reads .Value of the evaluation period, so that period must be set, and inserts it
            // into the RS_Jahre years text.
            w.Betrachtungszeitraum.Wert = string.Format(Properties.Resources.RS_Jahre, offGridData.Betrachtungszeitraum .Value);

            // Specific cost is rounded to two places, formatted as currency, and given a fixed
            // "/kWh" suffix.
            w.SpezifischeKostenJaehrl.Wert = offGridData.SpezKosten.Round(2).ToCurrencyString() + "/kWh";

            // The fuel-cost line is filled only when the system in the ModelClass singleton has a
            // backup generator; otherwise that field is left unchanged.
            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                w.BrennstoffkostenJaehrlNachInstallationDerAnlage.Wert = offGridData.JahresBrennstoffkosten.Round(2).ToCurrencyString() + "/" + Properties.Resources.RS_Jahr ;
            }          

            return w;
        }
    }
}
