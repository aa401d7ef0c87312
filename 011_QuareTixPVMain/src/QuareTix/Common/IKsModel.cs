/*
 * Declares a model that reports a registration flag and registration info lines and shows a
 * registration dialog.
 */
using System.Collections.Generic;

namespace QuareTix.Common
{
	public interface IKsModel
	{
		bool IsRegistered
		{
			get;
		}

		List<string> RegInfo();

		void ShowRegDialog();
	}
}
