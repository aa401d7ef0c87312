/*
 * Describes one kind of financial analysis by an ID, the main page it belongs to, and an
 * expression that picks its name from the resources. ResourceHelper turns that expression into
 * text each time FinancialAnalysisName is read.
 */
namespace QuareTix.PV.Main.Project
{
    using System;
    using System.Linq.Expressions;
    using QuareTix.PV.Main.ProgramConfiguration;
    using QuareTix.PV.Main.Properties;

    public class FinancialAnalysisType
    {
        #region Private Member
        private string id;
        /// <summary>
        /// Stays at the enum's default value until Page is set.
        /// </summary>
        private MainPagesEnum pageNumber;
        private Expression<Func<Resources, object>> financialAnalysisNameResource;
        #endregion

        #region Ctor
        public FinancialAnalysisType(string id)
        {
            this.id = id;
        }
        #endregion

        #region Eigenschaften
        public MainPagesEnum Page
        {
            get
            {
                return this.pageNumber;
            }

            set
            {
                this.pageNumber = value;
            }
        }

        /// <summary>
        /// The getter is private, so outside code can only set the selector; FinancialAnalysisName
        /// is the way to read the resolved text.
        /// </summary>
        public Expression<Func<Resources, object>> FinancialAnalysisNameResource
        {
            private get
            {
                return this.financialAnalysisNameResource;
            }

            set
            {
                this.financialAnalysisNameResource = value;
            }
        }

        public string FinancialAnalysisName
        {
            get
            {
                return ProgramConfiguration.ResourceHelper.GetString(this.FinancialAnalysisNameResource);
            }
        }

        public String ID
        {
            get
            {
                return this.id;
            }
        }
        #endregion
    }
}
