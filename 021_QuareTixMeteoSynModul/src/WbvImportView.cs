/*
 * User control for the file import tab. It implements IView so its presenter can report progress,
 * messages, the version string and the path. User actions (button clicks, the link and file drops)
 * are passed to a WbvImportPresenter. That presenter must be set through AttachPresenter before
 * any handler runs. Status text is published as Notice domain events rather than shown in this
 * control.
 */
namespace QuareTix.MeteoSynModul
{
	using System;
	using System.Windows.Forms;

	public partial class WbvImportView : UserControl, IView
	{
		WbvImportPresenter _presenter;

		public WbvImportView()
		{
			InitializeComponent();
			GuiConfigurator.Instance.ConfigureControls( this );
			// The single-file import button stays hidden; files arrive by drag and drop.
			btnWbvImport.Visible = false;
			// The path button and label appear only when the "wbvpath" toggle is on.
			if ( FeatureToggle.IsOn( "wbvpath" ) )
			{
				btnChangeWbvPath.Visible = true;
				lbWbvPath.Visible = true;
			}
			FeatureToggle.IsOn( "freedataimport" );
		}

		public void AttachPresenter( WbvImportPresenter presenter )
		{
			_presenter = presenter;
		}

		/// <summary>
		/// Reverses RecreateClick: the button stays disabled until the presenter calls this. The
		/// empty Notice clears the shown message.
		/// </summary>
		public void ImportFinished()
		{
			btnRecreate.Enabled = true;
			progressBar.Visible = false;
			DomainEvents.Raise( new Notice { Message = string.Empty } );
		}

		public void ReportProgress( int count, string name )
		{
			// The count wraps at Maximum (1000 in the designer), e.g. a count of 1234 shows as
			// 234.
			progressBar.Value = count % progressBar.Maximum;
		}

		public void SetMessage( string message )
		{
			DomainEvents.Raise( new Notice { Message = message + Environment.NewLine } );
		}

		public void SetVersionString( string version )
		{
			lblVersion.Text = version;
		}

		public void ShowMeteoSyn( bool withInterpolation )
		{
			MeteonormCopyRight.Visible = withInterpolation;
		}

		public void ShowWbvPath( string wbvPath )
		{
			lbWbvPath.Text = wbvPath;
		}

		#region EventHandler
		void ImportView_DragDrop( object sender, DragEventArgs e )
		{
			if ( e.Data.GetDataPresent( DataFormats.FileDrop ) )
			{
				string[] files = (string[]) e.Data.GetData( DataFormats.FileDrop );

				// Only the first file's ending is checked, and the check is case-sensitive. If it
				// matches, every dropped file is passed on.
				if ( files[ 0 ].EndsWith( "wbv" ) )
				{
					_presenter.ImportWbv( files );
				}
			}
		}

		void ImportView_DragEnter( object sender, DragEventArgs e )
		{
			if ( e.Data.GetDataPresent( DataFormats.FileDrop, false ) )
			{
				string[] files = (string[]) e.Data.GetData( DataFormats.FileDrop );
				// If the first file does not match, Effect is left unchanged and the drop is not
				// marked as a copy.
				if ( files[ 0 ].EndsWith( "wbv" ) )
				{
					e.Effect = DragDropEffects.Copy;
				}
			}
		}

		void RecreateClick( object sender, EventArgs e )
		{
			btnRecreate.Enabled = false;
			progressBar.Visible = true;
			_presenter.ReCreateDatabase();
		}

		void SetDragDropEffectDependingOnFileType( DragEventArgs e )
		{
			if ( e.Data.GetDataPresent( DataFormats.FileDrop, false ) )
			{
				string[] files = (string[]) e.Data.GetData( DataFormats.FileDrop );
				if ( files[ 0 ].EndsWith( ".wbv" ) )
				{
					e.Effect = DragDropEffects.Copy;
				}
				else
				{
					e.Effect = DragDropEffects.None;
				}
			}
		}

		void btnChangeWbvPath_Click( object sender, EventArgs e )
		{
			// The bar is visible only while SetWbvPath runs and is hidden as soon as it returns.
			progressBar.Visible = true;
			_presenter.SetWbvPath();
			progressBar.Visible = false;
		}

		void btnWbvImport_Click( object sender, EventArgs e )
		{
			var dialog = new OpenFileDialog();
			dialog.Filter = "wbv files(*.wbv)|*.wbv";
			dialog.Multiselect = true;
			if ( dialog.ShowDialog() == DialogResult.OK )
			{
				_presenter.ImportWbv( dialog.FileNames );
			}
		}

		void button1_Click_2( object sender, EventArgs e )
		{
			_presenter.ImportFile();
		}

		void linkLabel1_LinkClicked( object sender, LinkLabelLinkClickedEventArgs e )
		{
			_presenter.OpenMeteonormLink();
		}
		#endregion
	}
}
