/*
 * Holds one system type's fixed identifier, the financial analysis types offered for it, its page
 * list and schema path, and a resource selector that yields its display name. SystemName is looked
 * up through ResourceHelper on every read, using whatever expression was last assigned to
 * SystemNameResource, so that property has to be set for the name to resolve.
 */
using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Text;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Project
{
  public class SystemType
  {
    private readonly string m_ID;
    
    private List<FinancialAnalysisType> m_FinancialAnalysisTypes;

    [MethodImpl(MethodImplOptions.NoInlining)]
    public SystemType(string id)
    {
      m_FinancialAnalysisTypes = new List<FinancialAnalysisType>();
      // The ID is assigned only here; Id exposes no setter, so a system type keeps its identifier
      // for life.
      m_ID = id;
    }

    public List<FinancialAnalysisType> FinancialAnalysisTypes
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_FinancialAnalysisTypes; }
      [MethodImpl(MethodImplOptions.NoInlining)]
      set { m_FinancialAnalysisTypes = value; }
    }

    public string Id
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_ID; }
    }

    public List<MainPagesEnum> PageList { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }

    public string SchemaPath { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }

    public string SystemName
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get
      {
        // No name is cached: each read evaluates the stored selector again.
        return ResourceHelper.GetString(SystemNameResource);
      }
    }

    /// <summary>
    /// The getter is private, so outside code can assign the selector but only reach the name
    /// through SystemName.
    /// </summary>
    public System.Linq.Expressions.Expression<Func<Resources, object>> SystemNameResource { [MethodImpl(MethodImplOptions.NoInlining)]private get; [MethodImpl(MethodImplOptions.NoInlining)]set; }
  }
}
