/*
 * Reads grid-connected inverter products. The constructor adds the InvMPP and InvEfficiencyPoints
 * member names to the inherited IncludesDictionary, and lookups hand a specification to the
 * inherited GetBySpec.
 */
using System.Linq.Expressions;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using System.Collections.Generic;
using QuareTix.Common;
using System.Data.Objects;
 

namespace QuareTix.PV.DB
{
/// <summary>
/// Repository to read and write IPvInverterGridConnect
/// </summary>
public class InverterGridConRepository  : ProductRepository
{
	public InverterGridConRepository( IMainModuleContext context ): base(context)
	{
	    IncludesDictionary.Add(this.RefName<Products_PVInvGridConn>(x => x.InvMPP));
	    IncludesDictionary.Add(this.RefName<Products_PVInvGridConn>(x => x.InvEfficiencyPoints));
	}
	public IEnumerable<Products_PVInvGridConn> FindInverterGridConBySpecification(InverterGridConSpecification specification)
	{
		// The result comes straight from GetBySpec, with no extra filtering here.
		return GetBySpec(specification);
	}
}
}
