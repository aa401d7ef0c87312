/*
 * Wraps one value of type T for display and editing, with its captions, unit text and Min/Max
 * bounds. Captions and unit text come from resource expressions and are looked up through
 * ResourceHelper each time they are read. When a Quantity is set, values are converted between
 * their stored form and the user's display unit, using the Unit-aware conversions if a Unit is
 * also set. Without a Quantity, values pass through unchanged. ValueGui reads by turning Value
 * into text and parsing it as a double, and writes by converting back and casting to T with
 * Convert.ChangeType.
 */
namespace QuareTix.PV.Main
{
    using System;
    using System.Globalization;
    using System.Linq.Expressions;

    using QuareTix.Common;
    using QuareTix.Common.UnitConversion;
    using QuareTix.PV.Main.ProgramConfiguration;
    using QuareTix.PV.Main.Properties;
    using QuareTix.PV.Main.Units;

    public class ValueForGui<T>
    {
        /// <summary>
        /// Fallback text, returned by UnitText only when neither a unit resource expression nor a
        /// Quantity is set.
        /// </summary>
        private string unitText;

        public ValueForGui()
        {
        }

        public ValueForGui(Expression<Func<Resources, object>> caption, Expression<Func<Resources, object>> shortCaption)
        {
            this.CaptionExpression = caption;
            this.ShortCaptionExpression = shortCaption;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ValueForGui&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="caption">The caption.</param>
        public ValueForGui(Expression<Func<Resources, object>> caption)
        {
            this.CaptionExpression = caption;
            // With no separate short caption, ShortCaption shows the same resource as Caption.
            this.ShortCaptionExpression = caption;
        }

        public ValueForGui(Expression<Func<Resources, object>> caption, Expression<Func<Resources, object>> shortCaption, Expression<Func<Resources, object>> unitText)
        {
            this.CaptionExpression = caption;
            this.ShortCaptionExpression = shortCaption;
            this.UnitTextSymbol = unitText;
        }

        public string Caption
        {
            get { return ResourceHelper.GetString(this.CaptionExpression); }
        }

        public Guid Id
        {
            get;
            set;
        }

        public double Max
        {
            get;
            set;
        }

        public double MaxGui
        {
            get
            {
                // Max and Min are kept in the same form as Value, so MaxGui and MinGui go through
                // the same conversion as ValueGui and the bounds match the value shown.
                return this.ConvertToGUIValue(this.Max);
            }
        }

        public double Min
        {
            get;
            set;
        }

        public double MinGui
        {
            get { return this.ConvertToGUIValue(this.Min); }
        }

        public Quantity Quantity
        {
            // Quantity and Unit can only be set from outside; their getters are private, so only
            // the conversions in this class read them.
            private get;
            set;
        }

        public string ShortCaption
        {
            get
            {
                return ResourceHelper.GetString(this.ShortCaptionExpression);
            }
        }

        public Unit Unit
        {
            private get;
            set;
        }

        public string UnitText
        {
            get 
            {
                // Order of precedence: the resource symbol first, then the Quantity's symbol, then
                // the stored text. While either of the first two exists, setting UnitText does not
                // change what it returns.
                if (this.UnitTextSymbol != null)
                {
                    return ResourceHelper.GetString(this.UnitTextSymbol);
                }
                if (this.Quantity != null)
                {
                    return this.Quantity.GetUnitSymbol();
                }
                return this.unitText;
            }

            set
            {
                this.unitText = value;
            }
        }

        public T Value
        {
            get;
            set;
        }

        public string ValueAndUnit
        {
            get
            {
                // With a Quantity, the converted value is shown after Round(1). Without one,
                // Value's own ToString is shown with no conversion.
                return string.Format(ResourceHelper.ValueFormat, this.Quantity != null ? this.ValueGui.Round(1).ToString(CultureInfo.CurrentCulture) : this.Value.ToString(), this.UnitText);
            }
        }

        public double ValueGui
        {
            get
            {
                return this.ConvertToGuiDouble(this.Value);
            }

            set
            {
                if (this.Quantity != null)
                {
                    // This mirrors ConvertToGUIValue: with a Unit it converts to that Unit's value
                    // for the Quantity, and without one it converts to the SI value.
                    if (this.Unit != null)
                    {
                        double res = value.ToUnitValueFromUserValue(this.Unit, this.Quantity);
                        // For an integer T, Convert rounds to the nearest whole number with ties
                        // to even, so 2.5 is stored as 2.
                        this.Value = (T)Convert.ChangeType(res, typeof(T));
                    }
                    else
                    {
                        double res = value.ToSIValueForQuantity(this.Quantity);
                        this.Value = (T)Convert.ChangeType(res, typeof(T));
                    }
                }
                else
                {
                    this.Value = (T)Convert.ChangeType(value, typeof(T));
                }
            }
        }

        public double ValueSi
        {
            get
            {
                double valueDoubleUser;
                // Value is parsed with the current culture here, so a T whose text uses a
                // culture-specific decimal separator round-trips through this path only.
                if (!double.TryParse(this.Value.ToString(), out valueDoubleUser))
                {
                    // A Value whose text does not parse reads as 0.
                    return 0.0;
                }

                // Only Unit is used here; Quantity plays no part in the SI result.
                return this.Unit != null ? valueDoubleUser.ToSIValue(this.Unit) : valueDoubleUser;
            }
        }

        private Expression<Func<Resources, object>> CaptionExpression { get; set; }

        private Expression<Func<Resources, object>> ShortCaptionExpression { get; set; }

        private Expression<Func<Resources, object>> UnitTextSymbol { get; set; }

        public string GetCaptionAndValue()
        {
            return string.Format(ResourceHelper.CaptionAndValueFormat, this.Caption, this.ValueAndUnit);
        }

        public string ValueGuiRounded(int decimals)
        {
            // The value is converted, then rounded to the given number of decimals and formatted
            // with the current culture.
            return this.ValueGui.Round(decimals).ToString(CultureInfo.CurrentCulture);
        }

        public double ConvertToGuiDouble(string vString)
        {
            double valueDoubleUser;
            // The text is read as invariant culture, so "1.5" means one and a half
            // under every UI culture; empty, null or unparsable text yields 0.
            if (!double.TryParse(vString, NumberStyles.Float, CultureInfo.InvariantCulture, out valueDoubleUser))
            {
                return 0.0;
            }

            return this.ConvertToGUIValue(valueDoubleUser);
        }

        /// <summary>
        /// This is the single conversion to the display value that every GUI getter here relies on.
        /// </summary>
        private double ConvertToGUIValue(double valueDoubleUser)
        {
            if (this.Quantity != null)
            {
                return this.Unit != null ? valueDoubleUser.ToUserValueFromUnitValue(this.Unit, this.Quantity) : valueDoubleUser.ToUserValue(this.Quantity);
            }

            return valueDoubleUser;
        }

        public double ConvertToGuiDouble(T value)
        {
            double valueDoubleUser;
            // Unlike the string overload, this parses with the current culture, so Value's own
            // ToString output can be read back.
            if (!double.TryParse(value.ToString(), out valueDoubleUser))
            {
                return 0.0;
            }

            return this.ConvertToGUIValue(valueDoubleUser);
        }
    }
}
