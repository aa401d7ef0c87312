/*
 * Gathers the validators made by the That overloads into one list that belongs to this instance,
 * and answers questions about that list later. Each That call builds a typed validator, stores it
 * and returns it, so range checks can be chained on it. Failed checks show up later when IsValid
 * is read. Subclasses call Reset first so results from an earlier run do not mix in, then read the
 * count or the messages.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public abstract class BaseValidation
    {
        /// <summary>
        /// All That overloads and all query methods use this list; it is readonly, so Reset empties
        /// it and never replaces it.
        /// </summary>
        private readonly IList<IValidatorResult> _validatorResults = new List<IValidatorResult>();

        protected IList<IValidatorResult> ValidatorResults
        {
            get { return _validatorResults; }
        }

        public virtual bool HasValidationViolations()
        {
            return ViolationsCount() > 0;
        }

        public virtual void Reset()
        {
            ValidatorResults.Clear();
        }

        /// <summary>
        /// The validator is stored before any check runs, so checks chained on the returned object
        /// still count in later queries.
        /// </summary>
        public virtual IntValidator That(int value, string fieldName)
        {
            var v = new IntValidator(value, fieldName);
            ValidatorResults.Add(v);

            return v;
        }

        public virtual DoubleValidator That(double value, string fieldName)
        {
            var v = new DoubleValidator(value, fieldName);
            ValidatorResults.Add(v);

            return v;
        }

        public virtual StringValidator That(string value, string fieldName)
        {
            var v = new StringValidator(value, fieldName);
            ValidatorResults.Add(v);

            return v;
        }

        /// <summary>
        /// Returns the same instance, so Validate().That(...) does exactly what That(...) does.
        /// </summary>
        public virtual BaseValidation Validate()
        {
            return this;
        }

        public virtual List<string> ViolationMessages()
        {
            var strList = new List<string>();
            foreach (var result in ValidatorResults)
            {
                if (!result.IsValid)
                    strList.Add(result.ValidationMessage);
            }
            return strList;
        }

        /// <summary>
        /// Returns the failing result objects themselves, in insertion order, so another validation
        /// can copy them into its own list.
        /// </summary>
        public IList<IValidatorResult> Violations()
        {
            IList<IValidatorResult> strList = new List<IValidatorResult>();
            foreach (var result in ValidatorResults)
            {
                if (!result.IsValid)
                    strList.Add(result);
            }
            return strList;
        }

        public virtual int ViolationsCount()
        {
            var v = 0;
            foreach (var result in ValidatorResults)
            {
                if (!result.IsValid)
                    v++;
            }
            return v;
        }
    }
}
