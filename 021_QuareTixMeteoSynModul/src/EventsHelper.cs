using System;
using System.Windows.Forms;

namespace QuareTix.MeteoSynModul
{
	public static class EventsHelper
	{
		/// <summary>
		/// Invokes each subscriber separately and swallows its exceptions, so one failing handler
		/// does not stop the others. Null means no subscribers and is ignored.
		/// </summary>
		public  static void Fire(Delegate del, params object[] args)
		{
			if (del == null) return;

			Delegate[] delegates = del.GetInvocationList();

			// invoke delegates
			foreach (Delegate d in delegates)
			{
				try
				{
					d.DynamicInvoke(args);
				}
				catch (Exception)
				{
					
				}
			}
		}
	}
}
