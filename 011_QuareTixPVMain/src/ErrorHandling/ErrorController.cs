using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.GUI.Forms;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.ErrorHandling
{
    public class ErrorController
    {
        private readonly OffGridUeberpruefung _offGridUeberpruefung;
        private readonly OnGridUeberpruefung _onGridUeberpruefung;
        private readonly List<Contracts.Error> _allErrors;
        /// <summary>
        /// Created lazily on first access without locking, so the instance is intended for use from
        /// the UI thread.
        /// </summary>
        private static ErrorController _errorController;
        private string _allMessages;

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        protected ErrorController()
        {
            _offGridUeberpruefung = new OffGridUeberpruefung();
            _onGridUeberpruefung = new OnGridUeberpruefung();
            _allErrors = new List<Contracts.Error>();
        }

        public static ErrorController Instance
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return _errorController ?? (_errorController = new ErrorController()); }
        }

        public IErrorBar ErrorBar { get; set; }

        /// <summary>
        /// Returns if a page change is not allowed.
        /// </summary>
        /// <param name="afterSimulation">Is the view after a simulation</param>
        /// <param name="after3D">Is the view after 3D ansicht</param>
        /// <returns>Returns if page change is not allowed</returns>
        public bool NoPageChange(bool afterSimulation, bool after3D)
        {
            // Actuallize list!
            CollectErrorsAndSend();
            bool result;

            // After a simulation, pending simulation-forbidden, new-simulation or object-changed
            // entries also block the page change; after the 3D view only object-changed entries
            // add to plain errors.
            if (afterSimulation)
                result = (HasErrors() || HasErrors(ErrorType.SimulationForbidden) || HasErrors(ErrorType.NewSimulationNeeded) || HasErrors(ErrorType.ObjectChanged));  // Seitenwechsel nur, wenn alle anderen nicht aktvi sind
            else if (after3D)
                result = (HasErrors() || HasErrors(ErrorType.ObjectChanged));
            else
                result = HasErrors();
                
            if (result)
            {
                // The stored flag becomes false once the user ticks do-not-show-again, suppressing
                // the dialog from then on.
                ProgramConfiguration.IniObj.Instance.ShowPageChangeMessage = ShowMessagePageChangeNotAllowed(ProgramConfiguration.IniObj.Instance.ShowPageChangeMessage);
                // ErrorBar must be set before any blocking result, otherwise this line throws.
                ErrorBar.SetBlink();
            }

            return result;
        }

        private void FillMessage(ErrorType typ)
        {
            // Any type other than SimulationForbidden is reported with the page-change text.
            string typText = typ == ErrorType.SimulationForbidden ? Resources.RS_SimulationNichtErlaubt : Resources.RS_SeitenwechselNichtErlaubt;

            // Shows only the first entry of the type; the error label separates the heading from
            // it. HasErrors calls this, so each positive check overwrites the message, and the
            // last matching type in a chained condition wins.
            _allMessages = string.Format("{0}{1}{2}{1}", typText, Resources.RS_Fehler, _allErrors.First(m => m.Typ == typ).ErrorText);
        }

        private bool ShowMessagePageChangeNotAllowed(bool showIt)
        {
            if (showIt == false)
                return false;

            var messageDialog = new MessageBoxDoNotShowAgain(_allMessages);
            messageDialog.ShowDialog();
            // Returns whether the dialog should be shown next time.
            return messageDialog.DoNotShowAgain == false;
        }

        /// <summary>
        /// With no argument only entries of type Error are counted.
        /// </summary>
        private bool HasErrors(ErrorType typ = ErrorType.Error)
        {
            bool hasErrors = _allErrors.Any(e => e.Typ == typ);

            if (hasErrors)
                FillMessage(typ); // there can be only one typ

            return hasErrors;
        }

        /// <summary>
        /// Check if there are some error messages.
        /// </summary>
        /// <returns>
        ///   <c>true</c> if [contains errors] [the specified error]; otherwise, <c>false</c>.
        /// </returns>
        public bool HasErrorsWithBlink()
        {
            CollectErrorsAndSend();

            bool result = HasErrors();
            if (result)
                ErrorBar.SetBlink();

            return result;
        }

        public bool HasNoSimulationOrErrors()
        {
            bool result = HasErrors() || HasErrors(ErrorType.SimulationForbidden);
            return result == false;
        }

        /// <summary>
        /// checks Verschaltung or on grid and off grid, 
        /// sends them to ErrorBar, 
        /// Set OkEnabled
        /// </summary>
        public void CollectErrorsAndSend()
        {
            // A null host view means no OK button to update, so the full on-grid and off-grid
            // checks run without the wiring errors.
            if (OkEnabled == null)
            {
                // here, definitly on 3DAnsicht-Page
                FillErrorListAndSend(new List<Contracts.Error>());
                return;
            }
            SendVerschaltungsErrors();
            // OK is enabled only when nothing blocks simulation and at least one wiring exists in
            // the 3D data.
            OkEnabled.SetButtonOk(HasNoSimulationOrErrors() && OnGridUeberpruefung.Tmp3dListOfVerschaltungen.Count > 0);
        }

        /// <summary>
        /// checks on grid and off grid, 
        ///  add.User can send additional objects
        ///  send to ErrorBar
        /// </summary>
        public void CollectErrorsAndSend(Contracts.Error obj)
        {
            FillErrorListAndSend(new List<Contracts.Error>{obj});
        }

        /// <summary>
        /// Sends only the Verschaltung errors of the 3D view.
        /// </summary>
        public void SendVerschaltungsErrors()
        {
            // Replaces rather than appends, discarding any errors gathered by the other paths.
            _allErrors.Clear();
            _allErrors.AddRange(new OnGridUeberpruefung().VerschaltungsFehlerAus3D);

            if (ErrorBar != null)
            {
                ErrorBar.SetErrorMessages(_allErrors);
            }
        }

        public IHostView OkEnabled { get; set; }

        private void FillErrorListAndSend(IEnumerable<Contracts.Error> moreErrors)
        {
            _allErrors.Clear();
            _allErrors.AddRange(moreErrors);
            // Caller-supplied errors come first, followed by on-grid checks, then off-grid checks
            // only for off-grid systems.
            _allErrors.AddRange(_onGridUeberpruefung.CheckAll());
            if (ModelClass.Instance.SystemData.OffGrid)
            {
                _allErrors.AddRange(_offGridUeberpruefung.CheckAll());
            }
            if (ErrorBar != null)
            {
                ErrorBar.SetErrorMessages(_allErrors);
            }
        }

        public void ShowErrors(List<Main.Simulation.SimulationsMeldung> meldungen, bool simulationAborted)
        {
            var newErro = new List<Contracts.Error>();
            _allMessages = string.Empty;
            if (simulationAborted)
            {
                // An abort starts the message text with the abort notice; simulation messages are
                // appended after it.
                _allMessages = Resources.RS_Simulation_Abgebrochen + "\n\r";
            }
            foreach (Main.Simulation.SimulationsMeldung meldinhalt in meldungen)
            {
                newErro.Add(new Contracts.Error(meldinhalt.Message, meldinhalt.Type));
                _allMessages += meldinhalt.Message + "\n\r\n\r";
            }

            // Uses a separate show-again flag from the page-change message, though the same
            // dialog.
            ProgramConfiguration.IniObj.Instance.ShowSimulationAbortedMessage = ShowMessagePageChangeNotAllowed(ProgramConfiguration.IniObj.Instance.ShowSimulationAbortedMessage);
            FillErrorListAndSend(newErro);
            // Unlike FillErrorListAndSend, this call does not check ErrorBar for null.
            ErrorBar.SetBlink();
        }
    }
}
