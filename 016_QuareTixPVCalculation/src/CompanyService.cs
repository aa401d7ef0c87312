using System;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;

namespace QuareTix.PV.Calculation
{
    public class CompanyService
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Company GetCompanyForId(Guid id)
        {
            {
                using (var pvDbContext = IoCFactory.Resolve<PvDbContext>())
                {
                    // Returns null when no company has this ID.
                    Company company = pvDbContext.CompanySet.FirstOrDefault(p => p.ID.Equals(id));
                    return company;
                }
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public Company GetCompanyForName(String name)
        {
            using (PvDbContext pvDbContext = IoCFactory.Resolve<PvDbContext>())
            {
                // Matches the company whose name equals the text, ignoring case. Null if none.
                Company company = pvDbContext.CompanySet.FirstOrDefault(p => p.Name.ToLower() == name.ToLower());
                return company;
            }

        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public Company NewCompany(String name)
        {
            using (PvDbContext pvDbContext = IoCFactory.Resolve<PvDbContext>())
            {
                // Unlike GetCompanyForName, this match is not lowered, so case handling depends on
                // the database. Only a name equal to the given text counts as a match, so "Sol"
                // adds a new company even when an existing "Solaris" is stored.
                Company company = pvDbContext.CompanySet.FirstOrDefault(p => p.Name == name);

                if (company != null)
                {
                    return company;
                }

                company = pvDbContext.NewCompany(Guid.NewGuid());
                company.Name = name;
                company.IsUserDefined = true;

                // Saved before the context is disposed, so the returned company is already stored.
                pvDbContext.SaveChanges();

                return company;
            }
        }

    }
}
