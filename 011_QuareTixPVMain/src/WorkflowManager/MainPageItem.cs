/*
 * Describes one main page through its visibility and enabled flags, its AfterSimulation and
 * After3D flags, a class name, an identifier and a caption read from resources through
 * CaptionMember. New items start hidden and enabled.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.WorkflowManager {
  public class MainPageItem {
    public bool IsPageVisible { get; set; }
    public bool AfterSimulation { get; set; }
    public bool After3D { get; set; }

    public Expression<Func<Resources, object>> CaptionMember { private get; set; }
    public string CaptionName {
      get { return ResourceHelper.GetString(CaptionMember); }
    }
    
    public string ClassName { get; set; }
    public string Identifier { get; set; }
    public bool IsPageEnabled { get; set; }

    /// <summary>
    /// A page counts as shown only when it is both visible and enabled.
    /// </summary>
    public bool IsPageShown {
      get { return IsPageVisible && IsPageEnabled;}
    }

    public MainPageItem() {
      AfterSimulation = false;
      After3D = false;
      IsPageVisible = false;
      IsPageEnabled = true;
    }
  }
}
