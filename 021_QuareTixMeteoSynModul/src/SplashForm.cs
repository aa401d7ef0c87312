/*
 * Borderless splash window centred on screen. It shows a progress message while the program
 * starts. Its constructor subscribes to ProgressMessage domain events, so any code raising one
 * updates the label without a reference to the form. Updates are posted with BeginInvoke, so they
 * may come from any thread and run later on the UI thread.
 */
namespace QuareTix.MeteoSynModul
{
	using System;
	using System.Windows.Forms;

	public class SplashForm : Form
	{
		System.ComponentModel.IContainer components;
		NewProgressBar progressBar;
		Label label1;

		public SplashForm()
		{
			InitializeComponent();
			GuiConfigurator.Instance.ConfigureControls( this );
			StartPosition = FormStartPosition.CenterScreen;
			FormBorderStyle = FormBorderStyle.None;
			ShowInTaskbar = false;
			DomainEvents.Register<ProgressMessage>( s => ProgressChanged( s ) );
		}

		public void ProgressChanged( ProgressMessage pm )
		{
			ProgressChanged( pm.Progress, pm.Content );
		}

		/// <summary>
		/// BeginInvoke throws InvalidOperationException when the window handle does not exist yet
		/// or is gone. That case is swallowed, so early or late messages are dropped.
		/// </summary>
		public void ProgressChanged( int progress, string message )
		{
			try
			{
				if ( progressBar != null )
				{
					BeginInvoke( new MethodInvoker( () => progressBar.Value = progress ) );
				}
				if ( label1 != null )
				{
					BeginInvoke( new MethodInvoker( () => label1.Text = message ) );
				}
			}
			catch ( InvalidOperationException )
			{ }
		}

		public void ShowMessage( string message )
		{
			try
			{
				if ( label1 != null )
				{
					BeginInvoke( new MethodInvoker( () => label1.Text = message ) );
				}
			}
			catch ( Exception )
			{ }
		}

		void SplashForm_Load( object sender, System.EventArgs e )
		{
			// Transparent so the background image shows behind the text.
			label1.BackColor = System.Drawing.Color.Transparent;
		}

		protected override void Dispose( bool disposing )
		{
			if ( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( SplashForm ) );
			this.label1 = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Font = new System.Drawing.Font( "Tahoma", 11.25F, System.Drawing.FontStyle.Bold );
			this.label1.Location = new System.Drawing.Point( 14, 367 );
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size( 0, 18 );
			this.label1.TabIndex = 1;
			this.label1.UseWaitCursor = true;
			// 
			// SplashForm
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF( 6F, 13F );
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = ( (System.Drawing.Image) ( resources.GetObject( "$this.BackgroundImage" ) ) );
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
			this.ClientSize = new System.Drawing.Size( 532, 420 );
			this.Controls.Add( this.label1 );
			this.DoubleBuffered = true;
			this.Name = "SplashForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Splash";
			this.UseWaitCursor = true;
			this.Load += new System.EventHandler( this.SplashForm_Load );
			this.ResumeLayout( false );
			this.PerformLayout();
		}
	}
}
