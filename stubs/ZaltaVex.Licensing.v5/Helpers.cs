// Plain stand-in for helpers of the ZaltaVex licensing library (no registry serves it): strings,
// time-outs. Written from the calls of 018.
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Threading;

namespace ZaltaVex.Licensing.v5 {
	/// <summary>The library's string table is absent: a text is its key, followed by its arguments.</summary>
	public static class SR {
		public static string GetString(string key, params object[] args) {
			if (args == null || args.Length == 0)
				return key;
			return key + ": " + string.Join(", ", Array.ConvertAll(args, arg => Convert.ToString(arg, CultureInfo.CurrentCulture)));
		}
	}

	public static class Utils {
		public static string FormatTimeStamp(DateTime time) {
			return time.ToLocalTime().ToString("g", CultureInfo.CurrentCulture);
		}
	}

	/// <summary>Images of the licensing screens; the originals are absent, these are blank placeholders.</summary>
	public static class Images {
		public static Image Reconnect {
			get { return new Bitmap(16, 16); }
		}
	}

	/// <summary>A time-out that counts down from its start.</summary>
	public class TimeoutWrapper {
		private readonly int milliseconds;
		private DateTime start;

		public TimeoutWrapper(int milliseconds, bool startExpired) {
			this.milliseconds = milliseconds;
			start = startExpired ? DateTime.UtcNow.AddMilliseconds(-milliseconds) : DateTime.UtcNow;
		}

		public TimeSpan Remaining {
			get {
				TimeSpan left = start.AddMilliseconds(milliseconds) - DateTime.UtcNow;
				return left > TimeSpan.Zero ? left : TimeSpan.Zero;
			}
		}

		/// <summary>Milliseconds left.</summary>
		public int Value {
			get { return (int)Remaining.TotalMilliseconds; }
		}

		public bool IsExpired {
			get { return Remaining == TimeSpan.Zero; }
		}

		public void Restart() {
			start = DateTime.UtcNow;
		}
	}
}
