/*
 * Holds four EconomySequence objects for feed-in, consumption, generation and direct sale of
 * power, each built from the same month count when the object is created. Every property is a
 * plain get and set with no checks, so nothing later keeps the four built alike or non-null.
 */
namespace QuareTix.PV.Main.EconomyPVSOL
{
    using System.Runtime.CompilerServices;

    public class IncentiveConcepts
    {
        /// <summary>
        /// Backing fields for the four properties; the constructor fills them through the setters,
        /// never left null after construction.
        /// </summary>
        private EconomySequence feedIn;
        private EconomySequence consumption;
        private EconomySequence generation;
        private EconomySequence directSaleOfPower;

        /// <summary>
        /// Passes timeFrameInMonths unchecked to each sequence, for example 240 for a twenty-year
        /// span, so all four start from one argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IncentiveConcepts(int timeFrameInMonths)
        {
            this.FeedIn = new EconomySequence(timeFrameInMonths);
            this.Consumption = new EconomySequence(timeFrameInMonths);
            this.Generation = new EconomySequence(timeFrameInMonths);
            this.DirectSaleOfPower = new EconomySequence(timeFrameInMonths);
        }

        /// <summary>
        /// Setters here and below store the value as given, replacing the constructor's sequence,
        /// null included.
        /// </summary>
        public EconomySequence Consumption
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.consumption;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.consumption = value;
            }
        }

        public EconomySequence DirectSaleOfPower
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.directSaleOfPower;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.directSaleOfPower = value;
            }
        }

        public EconomySequence FeedIn
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.feedIn;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.feedIn = value;
            }
        }

        public EconomySequence Generation
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.generation;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.generation = value;
            }
        }
    }
}
