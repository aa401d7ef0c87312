/*
 * View contract for the import screen. It covers progress, messages, a version label, a path
 * display, import completion and the Meteonorm notice.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IView
	{
		void ImportFinished();

		void ReportProgress( int count, string name );

		void SetMessage( string message );

		void SetVersionString( string version );

		void ShowMeteoSyn( bool withInterpolation );

		void ShowWbvPath( string wbvPath );
	}
}
