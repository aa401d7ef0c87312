using System.Collections.Generic;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Contracts
{
    // Token: 0x02000AB1 RID: 2737
    public interface ICompanyRepository : IRepository<Company>
    {
        // Token: 0x06006BE3 RID: 27619
        IEnumerable<Company> FindCompaniesBySpec(ISpecification<Company> specification);
    }
}
