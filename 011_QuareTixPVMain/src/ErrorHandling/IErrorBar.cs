/*
 * Declares an error bar that receives a list of errors and can blink.
 */
using QuareTix.PV.Contracts;
using System.Collections.Generic;

namespace QuareTix.PV.Main.ErrorHandling
{
	public interface IErrorBar
	{
		void SetErrorMessages(List<Error> fehlerCode);

		void SetBlink();
	}
}
