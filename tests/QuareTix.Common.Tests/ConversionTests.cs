/*
 * Pins the string, number, date and flag conversions of the common extension methods while the
 * thread culture is German. Any result that picked up that culture's decimal comma or date order
 * would fail an assert. xUnit builds a new instance for each test, so the constructor switches the
 * culture before every test and Dispose restores the captured one afterwards.
 */
using System;
using System.Globalization;
using System.Threading;
using Xunit;

namespace QuareTix.Common.Tests
{
    /// <summary>The conversions the program relies on to write and read its files on any locale.</summary>
    public class ConversionTests : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so this captures the runner's
        /// culture before it is switched, and Dispose can put it back.
        /// </summary>
        private readonly CultureInfo _culture = Thread.CurrentThread.CurrentCulture;

        public ConversionTests()
        {
            // A locale with decimal comma and day-first dates, where current-culture code goes wrong.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        }

        public void Dispose()
        {
            Thread.CurrentThread.CurrentCulture = _culture;
        }

        [Fact]
        public void NumbersAndFlagsRoundTripInInvariantCulture()
        {
            Assert.Equal("1234.5", 1234.5.ToInvString());
            Assert.Equal(1234.5, "1234.5".ToDouble());
            Assert.Equal(0.25f, "0.25".ToFloat());
            Assert.Equal(-7, "-7".ToInt());
            Assert.True(true.ToInvString().ToBool());
            Assert.False("0".ToBool());
            Assert.True("1".ToBool());
            // Values of editors and grid cells arrive as object.
            Assert.Equal(2.5, ((object)"2.5").ToDouble());
            // A boxed decimal 2.6 rounds to 3 rather than being cut to 2.
            Assert.Equal(3, ((object)2.6m).ToInt());
            // A boxed nullable float arrives as a boxed float and must still be written with a
            // point.
            Assert.Equal("0.5", ((object)(float?)0.5f).ToInvString());
        }

        [Fact]
        public void DatesRoundTripInInvariantCulture()
        {
            var date = new DateTime(2024, 3, 1, 13, 45, 10);
            // Both pairs must give back the exact value, seconds included, whether through
            // invariant text or through the invariant date form.
            Assert.Equal(date, date.ToInvString().ToInvDateTime());
            Assert.Equal(date, date.ToInvariantDate().ToDateTime());
        }

        [Fact]
        public void TextThatIsNoValueThrowsAndNullGivesDefault()
        {
            // Text that is no number throws rather than giving zero; only null maps to the default
            // value.
            Assert.Throws<FormatException>(() => "1,5x".ToDouble());
            Assert.Throws<FormatException>(() => "abc".ToInt());
            Assert.Throws<FormatException>(() => "yes".ToBool());
            Assert.Equal(0.0, ((string)null).ToDouble());
            Assert.False(((string)null).ToBool());
            Assert.True(((string)null).IsEmpty());
            Assert.True(string.Empty.IsEmpty());
        }

        [Fact]
        public void RoundingAndWholeNumbers()
        {
            Assert.Equal(1.23, 1.2349.Round(2));
            // Halves go to the even neighbour, so 2.5 gives 2 and 3.5 gives 4; halves are not
            // always rounded up.
            Assert.Equal(2, 2.5.ToInt());
            Assert.Equal(4, 3.5f.ToInt());
            // A plain widening cast of 0.1f gives about 0.10000000149, so equality with 0.1
            // requires a conversion that yields the decimal value as written.
            Assert.Equal(0.1, 0.1f.ToDouble());
        }

        private class Model
        {
            public double Power { get; set; }
        }

        [Fact]
        public void FieldNameIsTheReadMember()
        {
            var model = new Model();
            Assert.Equal("Power", model.FieldName(x => x.Power));
            // With object as the result type, the compiler wraps the double read in a conversion
            // node, so FieldName must look through it to reach the member.
            Assert.Equal("Power", AlsavexExtensionMethods.FieldName<Model, object>(model, x => x.Power));
            // A lambda that reads no member is refused.
            Assert.Throws<ArgumentException>(() => model.FieldName(x => 1));
        }
    }
}
