/*
 * Takes measured series F, G, H and T, and exposes the resulting MeteonormHours.
 */
namespace QuareTix.MeteoSynModul
{
	using System.Collections.Generic;

	public interface IMeasuredData
	{
		List<double> F { set; }

		List<double> G { set; }

		List<double> H { set; }

		MeteonormHours MeteonormHours { get; }

		List<double> T { set; }
	}
}
