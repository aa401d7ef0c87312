/*
 * Static drawing dimensions, colours and layers for plan graphics, plus factories for simple
 * PlanPolygons. Most sizes are derived on each read from the 20-unit Breite (X) and Hoehe (Y), so
 * changing those two rescales the halves, multiples and outlines built from them. The factory
 * methods give each polygon points relative to its position and connection ports in absolute
 * coordinates.
 */
namespace QuareTix.PV.Main.Plan
{
  using System.Collections.Generic;
  using System.Drawing;
  using QuareTix.Common.CAD;
  using SlimDX;

  /// <summary>
  /// Klasse für die Verwaltung von Vektoren
  /// </summary>
  public class StandardVektoren
  {
    /// <summary>
    /// These are public, non-readonly static fields, so any reassignment affects every later reader
    /// in the process.
    /// </summary>
    public static Vector2 AbstandzuMpPs = new Vector2(8.0f, 8.0f);
    public static Vector2 Legendenstart = new Vector2(10.0f, 190.0f);
    public static Vector2 Schriftabstand = new Vector2(2.0f, 3.0f);
    public static Vector2 StartPunkt = new Vector2(10.0f, 200.0f);

    /// <summary>
    /// One list is shared by all users; Blocklayer reads index 0 and LegendenLayer index 4 of it.
    /// </summary>
    private static readonly LayerList LayerenListe = new LayerList();

    /// <summary>
    /// Ruft die Farbe LightSkyBlue auf, welche benutzt wird, um den
    /// Strang zu kennzeichnen.
    /// </summary>
    public static Color Strangfarbe
    {
      get { return Color.LightSkyBlue; }
    }

    /// <summary>
    /// Ruft die Farbe für die Wechselspannung ab.
    /// Orange bzw. 255/128/0 RGB 
    /// </summary>
    public static Color ACfarbe
    {
      get { return Color.FromArgb(255, 128, 0); }
    }

    /// <summary>
    /// Ruft die Farbe für die Gleichspannung ab.
    /// Grün bzw. 0/192/0 RGB 
    /// </summary>
    public static Color DCfarbe
    {
      get { return Color.FromArgb(0, 192, 0); }
    }

    public static Vector2 AnderthalbHoehe
    {
      // Example: (0,20) + (0,10) = (0,30).
      get { return Hoehe + HalbeHoehe; }
    }

    public static PlanLayer Blocklayer
    {
      get { return LayerenListe[0]; }
    }

    public static Vector2 Breite
    {
      get { return new Vector2(20.0f, 0.0f); }
    }

    /// <summary>
    /// Einzeichnen aus Format DIN A4
    /// </summary>
    public static Vector2 EinZeichen
    {
      get { return new Vector2(6, 8); }
    }

    public static Vector2 HalbeBreite
    {
      get { return Breite / 2f; }
    }

    public static Vector2 HalbeHoehe
    {
      get { return Hoehe / 2f; }
    }

    public static Vector2 Hoehe
    {
      get { return new Vector2(0.0f, 20.0f); }
    }

    public static Vector2 KleineSchraege
    {
      // Example: KleinesQuadrat is (10,10), so this is (7.5,7.5), a short 45-degree diagonal.
      get { return KleinesQuadrat * 0.75f; }
    }

    public static Vector2 KleinesQuadrat
    {
      get { return HalbeBreite + HalbeHoehe; }
    }

    public static Vector2 Kreisdurchmesser
    {
      get { return new Vector2(2, 2); }
    }

    public static Color LegendColor
    {
      get { return Color.FromArgb(86, 130, 182); }
    }

    public static PlanLayer LegendenLayer
    {
      get { return LayerenListe[4]; }
    }

    /// <summary>
    /// Rechteckige Ansicht quer 2 zu 1
    /// </summary>
    public static List<Vector2> ModulToList
    {
      // This is a closed outline because the start point is repeated at the end:
      // (0,0),(0,20),(40,20),(40,0),(0,0), a 40 by 20 landscape rectangle.
      get { return new List<Vector2> { Null, Hoehe, Hoehe + ZweimalBreite, ZweimalBreite, Null }; }
    }

    public static Vector2 Null
    {
      get { return new Vector2(0); }
    }

    public static Vector2 Quadrat
    {
      get { return Breite + Hoehe; }
    }

    public static List<Vector2> QuadratToList
    {
      get { return new List<Vector2> { Null, Hoehe, Quadrat, Breite, Null }; }
    }

    public static Vector2 SechsmalBreite
    {
      get { return Breite * 6; }
    }

    /// <summary>
    /// Groesse des Textes innerhalb einer Schiene
    /// </summary>
    public static Vector2 Textgroesse
    {
      // Example: (40,0) + (0,10) - (4,0) = (36,10), the doubled width minus the horizontal font
      // spacing on both sides.
      get { return ZweimalBreite + HalbeHoehe - new Vector2(2 * Schriftabstand.X, 0); }
    }

    public static Vector2 ViermalBreite
    {
      get { return Breite * 4; }
    }

    public static Vector2 ViertelHoehe
    {
      get { return Hoehe / 4f; }
    }

    public static Vector2 ZweimalBreite
    {
      get { return Breite * 2; }
    }

    public static PlanPolygon Leitung(Vector2 ortsVector, Vector2 laenge)
    {
      // The points are relative to ortsVector, while the ports are absolute. Example: ortsVector
      // (10,200) and laenge (20,0) give a left port at (10,200) and a right port at (30,200).
      var polygon = new PlanPolygon(ortsVector, new List<Vector2> { Null, laenge });
      polygon.LeftPorts.Add(ortsVector);
      polygon.RightPorts.Add(ortsVector + laenge);
      return polygon;
    }

    public static PlanPolygon Leitungsquerschnitt()
    {
      // This is the KleineSchraege diagonal placed at the origin, and it has no ports.
      var polygon = new PlanPolygon(Null, new List<Vector2> { Null, KleineSchraege });
      return polygon;
    }

    public static PlanPolygon Viereck(Vector2 ortsVector, Vector2 breite, Vector2 hoehe)
    {
      var polygon = new PlanPolygon(ortsVector, new List<Vector2> { Null, hoehe, breite + hoehe, breite, Null });
      // The left port sits at mid-height of the left edge, and the right port is that point
      // shifted by breite. Example: OrtsVector (0,0), breite (40,0) and hoehe (0,20) give ports at
      // (0,10) and (40,10).
      polygon.LeftPorts.Add(polygon.OrtsVector + (hoehe / 2f));
      polygon.RightPorts.Add(polygon.LeftPorts[0] + breite);
      return polygon;
    }
  }
}
