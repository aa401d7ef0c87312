/*
 * Stores shading settings for a PV field: whether horizon shading applies, a percentage shading
 * value wrapped for the GUI, and horizon points keyed by an integer. The full constructor runs the
 * default one first and then copies the given values, taking its own copy of the horizon points.
 * AddZeroPoint adds a zero-valued point at key 0 or 180 depending on hemisphere, unless that key
 * already exists.
 */
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.PvField
{
  public class Verschattung
  {
    public Dictionary<int, int> HorizonPoints;

    [MethodImpl(MethodImplOptions.NoInlining)]
    public Verschattung()
    {
      IsHorizontVerschattung = false;
      ProzentualeVerschattung = ValueForGUIFactory.GenerateValueForGUI<double>( GUIValueIds.ProzentualeVerschattung );
      HorizonPoints = new Dictionary<int, int>();
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public Verschattung(bool istHorizontVerschattung, double prozentualeVerschattung, Dictionary<int, int> horizontPunkte)
      : this()
    {
      // Relies on this() having created the GUI value, whose Value is then overwritten.
      ProzentualeVerschattung.Value = prozentualeVerschattung;
      IsHorizontVerschattung = istHorizontVerschattung;
      // A fresh dictionary filled entry by entry means later changes to the caller's dictionary do
      // not reach this object.
      HorizonPoints = new Dictionary<int, int>();
      foreach(KeyValuePair<int,int> point in horizontPunkte)
      {
        HorizonPoints.Add( point.Key , point.Value );
      }
    }

    public bool IsHorizontVerschattung { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }

    public ValueForGui<double> ProzentualeVerschattung { [MethodImpl(MethodImplOptions.NoInlining)]get; [MethodImpl(MethodImplOptions.NoInlining)]set; }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void AddZeroPoint(bool isNordhalbkugel)
    {
      // An existing point at the key keeps its value; e.g. northern with {0:15, 90:10} stays
      // unchanged, while {90:10} becomes {90:10, 0:0}.
      if(isNordhalbkugel && !HorizonPoints.ContainsKey(0))
      {
        HorizonPoints.Add(0, 0);
      }
      // For the southern hemisphere the anchor key is 180 instead of 0.
      if(!isNordhalbkugel && !HorizonPoints.ContainsKey(180))
      {
        HorizonPoints.Add(180, 0);
      }
    }
  }
}
