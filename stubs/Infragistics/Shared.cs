// Replacement written for QuareTix PV: Infragistics.Shared base types (sub-objects that hold
// settings, the date/time spin increment). Own code, written from the project's callers.
using System;

namespace Infragistics.Shared
{
    /// <summary>Base of the settings objects (appearances, tabs, nodes): carries a tag and the
    /// localisation hint the designers set.</summary>
    public abstract class SubObjectBase
    {
        public string ForceApplyResources { get; set; } = string.Empty;
        public object Tag { get; set; }

        /// <summary>Raised when a value of the object changes, so its owner can repaint.</summary>
        public event EventHandler SubObjectPropChanged;

        protected void NotifyPropChange()
        {
            SubObjectPropChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>Step of a date/time spin button.</summary>
    public class DateTimeIncrement
    {
        public int Years { get; set; }
        public int Months { get; set; }
        public int Days { get; set; }
        public int Hours { get; set; }
        public int Minutes { get; set; }
        public int Seconds { get; set; }

        public DateTime AddTo(DateTime value, int sign)
        {
            return value.AddYears(sign * Years).AddMonths(sign * Months).AddDays(sign * Days)
                .AddHours(sign * Hours).AddMinutes(sign * Minutes).AddSeconds(sign * Seconds);
        }
    }
}
