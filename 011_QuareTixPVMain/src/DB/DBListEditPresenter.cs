namespace QuareTix.PV.Main.DB
{
    using QuareTix.PV.Contracts;
    using QuareTix.PV.ViewModels;

    /// <summary>
    /// Base class for list edit presenters.
    /// </summary>
    public class DBListEditPresenter
    {
        /// <summary>
        /// The view model.
        /// </summary>
        protected DbListEditViewModel dbListEditViewModel;

        /// <summary>
        /// Initializes a new instance of the <see cref="DBListEditPresenter"/> class.
        /// </summary>
        /// <param name="view">The view.</param>
        /// <param name="dbListEditViewModel">The database list edit view model.</param>
        public DBListEditPresenter(IDbEditView<DbListEditViewModel> view, DbListEditViewModel dbListEditViewModel)
        {
            this.dbListEditViewModel = dbListEditViewModel;
            // View must be set before Initialize, which reads it.
            View = view;
            Initialize();
        }

        /// <summary>
        /// Gets or sets the dialog view.
        /// </summary>
        /// <value>
        /// The view.
        /// </value>
        private IDbEditView<DbListEditViewModel> View { get; set; }

        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public void Initialize()
        {
            View.ViewModel = dbListEditViewModel;
            // OnClose is wired to the view model before View.Initialize so the view finds the
            // command when it starts.
            View.ViewModel.OnClose = new DelegateCommand(OnClose, null);
            View.Initialize();
        }

        /// <summary>
        /// Called when dialog is closed.
        /// </summary>
        public void OnClose()
        {
        }
    }
}
