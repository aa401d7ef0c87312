/*
 * Keeps a GeneratorCalculationModel for checking; CeckProduct returns true and leaves the passed
 * error dictionary unchanged.
 */
using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
	public class GeneratorVerification
	{
		private GeneratorCalculationModel Model { get; set; }

		public GeneratorVerification(GeneratorCalculationModel GeneratorCalculationModel)
		{
			Model = GeneratorCalculationModel;
		}

		public bool CeckProduct(Dictionary<string, string> errorList)
		{
			bool ret = true;
			return ret;
		}
	}
}
