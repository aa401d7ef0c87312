using System.Collections.Generic;
using QuareTix.PV.Main.Authorization;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.Project
{
    /// <summary>
    /// The pages of the project types (SystemAndEconomySelect): the input pages of a system type, the
    /// page of a financial analysis type and, with feature settings, the licensed project types.
    /// </summary>
    public class ProjectTypeController
    {
        private readonly SystemAndEconomySelect _select;

        public ProjectTypeController()
        {
            _select = new SystemAndEconomySelect();
        }

        public ProjectTypeController(FeatureSettings featureSettings)
        {
            _select = new SystemAndEconomySelect(featureSettings);
        }

        /// <summary>A new list each call: callers add the economy page to it.</summary>
        public List<MainPagesEnum> FindPagesFromId(string systemTypeId)
        {
            return new List<MainPagesEnum>(_select.GetPageListForSystemType(systemTypeId));
        }

        public MainPagesEnum FindFianacialAnalysisPageFromId(string financialAnalysisId)
        {
            return _select.GetPageForFinancialAnalysisType(financialAnalysisId);
        }

        public List<ProjectType> FindAllProjektTypeCombinations()
        {
            return _select.ProjectTypes;
        }
    }

    /// <summary>The project types offered on the system page and the one of the current project.</summary>
    public class ProjectTypeWorkflow
    {
        private readonly SystemAndEconomySelect _select;

        public ProjectTypeWorkflow(FeatureSettings featureSettings)
        {
            _select = new SystemAndEconomySelect(featureSettings);
        }

        public List<ProjectType> GetProjectTypes()
        {
            return _select.ProjectTypes;
        }

        public ProjectType GetCurrentProjectType()
        {
            return _select.SelectedProjectType;
        }
    }
}
