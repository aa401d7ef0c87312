/*
 * Pairs a system type, fixed at construction, with an optional financial analysis type and builds
 * the name shown for the combination.
 */
namespace QuareTix.PV.Main.Project
{
    public class ProjectType
    {
        #region Member
        private FinancialAnalysisType fa;
        private SystemType sysType;
        #endregion

        #region Ctor
        public ProjectType(SystemType s)
        {
            this.SystemType = s;
        }
        #endregion

        #region Eigenschaften
        public string DisplayName
        {
            get
            {
                // With an analysis, the name is both parts joined, so "A" and "B" give "A - B".
                // Without one, it is just the system name.
                return this.WithFinancialAnalysis ?
                    string.Format("{0} - {1}", this.SystemType.SystemName, this.FinancialAnalysisType.FinancialAnalysisName) :
                    this.SystemType.SystemName;
            }
        }

        public FinancialAnalysisType FinancialAnalysisType
        {
            get
            {
                return this.fa;
            }

            set
            {
                this.fa = value;
            }
        }

        public SystemType SystemType
        {
            get
            {
                return this.sysType;
            }

            private set
            {
                this.sysType = value;
            }
        }

        public bool WithFinancialAnalysis
        {
            get
            {
                // Setting FinancialAnalysisType to null turns the analysis part of the name off.
                return this.FinancialAnalysisType != null;
            }
        }
        #endregion
    }
}
