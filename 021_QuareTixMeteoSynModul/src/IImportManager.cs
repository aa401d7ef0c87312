/*
 * Import contract that converts a file and exposes the converter, a display name, a file filter
 * and a message.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IImportManager
	{
		#region Properties
		IClimaConverter ClimaConverter { get; }

		string DisplayText { get; }
		string ExtensionFilter { get; }

		string Message { get; set; }

		#endregion Properties

		#region Methods

		bool Convert( string file );

		#endregion Methods
	}
}
