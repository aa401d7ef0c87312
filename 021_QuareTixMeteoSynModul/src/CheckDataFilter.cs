/*
 * Turns an editor value into display text: an int of 1950 or more shows as its digits, anything
 * lower is blank (1949 gives "", 2000 gives "2000").
 */
namespace QuareTix.MeteoSynModul
{
	using System;
	using Infragistics.Win;

	class CheckDataFilter : IEditorDataFilter
	{

		public object Convert( EditorDataFilterConvertArgs conversionArgs )
		{
			try
			{
				if ( (int) conversionArgs.Value < 1950 )
				{
					return string.Empty;
				}
			}
			catch ( Exception )
			{
				return string.Empty;
			}
			return conversionArgs.Value.ToString();
		}
	}
}
