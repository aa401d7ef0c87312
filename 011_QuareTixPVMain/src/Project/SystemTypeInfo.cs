using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.Project
{
  public class SystemTypeInfo
  {
    private readonly Authorization.SystemAndEconomySelect m_SystemTypeMap;
    private string m_EcononmyID;
    private MainPagesEnum m_Economy;
    private string m_ID;
    private List<MainPagesEnum> m_Pages;
    private bool m_WithFinancialAnalysis;

    [MethodImpl(MethodImplOptions.NoInlining)]
    public SystemTypeInfo()
    {
      m_SystemTypeMap = new Authorization.SystemAndEconomySelect();
      ID = Stuff.PVSystemTypePV;
    }

    public string ID
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_ID; }
      [MethodImpl(MethodImplOptions.NoInlining)]
      set
      {
        m_ID = value;
        // Every ID change replaces the page list, so all page-based flags reflect the latest ID
        // only.
        m_Pages = m_SystemTypeMap.GetPageListForSystemType(m_ID);
      }
    }

    public bool WithFinancialAnalysis
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_WithFinancialAnalysis; }
      [MethodImpl(MethodImplOptions.NoInlining)]
      set { m_WithFinancialAnalysis = value; }
    }

    public string EcononmyID
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_EcononmyID; }
      [MethodImpl(MethodImplOptions.NoInlining)]
      set
      {
        m_EcononmyID = value;
        // Assigning an economy ID always enables financial analysis; to disable it,
        // WithFinancialAnalysis must be set to false after this setter.
        WithFinancialAnalysis = true;
        m_Economy = m_SystemTypeMap.GetPageForFinancialAnalysisType(m_EcononmyID);
      }
    }

    public bool Has3D
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.uc3DVisualization); }
    }

    public bool HasPv
    {
      // A system with only the 3D visualization page also counts as PV, e.g. pages
      // {uc3DVisualization} gives HasPv and Has3D both true.
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucPvField) || m_Pages.Contains(MainPagesEnum.uc3DVisualization); }
    }

    public bool HasBackUpGenerator
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucZusatzgenerator); }
    }

    public bool HasCable
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucCable); }
    }

    public bool HasBatterySytem
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucBatterySystem); }
    }

    public bool HasPlan
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucPlan); }
    }

    public bool OffGrid
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucClusters); }
    }

    public bool HasConsumption
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return m_Pages.Contains(MainPagesEnum.ucVerbrauch); }
    }

    public bool WithPVSOLEconomy
    {
      // Turning WithFinancialAnalysis off makes both economy flags false without clearing
      // m_Economy, so turning it back on restores the previous economy kind.
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return WithFinancialAnalysis && m_Economy == MainPagesEnum.ucEconomy; }
    }

    public bool WithOffGridEconomy
    {
      [MethodImpl(MethodImplOptions.NoInlining)]
      get { return WithFinancialAnalysis && m_Economy == MainPagesEnum.ucEconomyOffGrid; }
    }
  }
}
