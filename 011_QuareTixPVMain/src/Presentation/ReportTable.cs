/*
 * Builds a report as a flat list of ReportLine rows, one row per call to the layout methods. Each
 * layout method starts a row through NewLine, which appends an empty ReportLine, tags it under the
 * "Typ" key, and makes it currentLine. AddColumn then writes that method's values into
 * currentLine. Variable and LLVariable append their own rows, built with true, without touching
 * currentLine. TitelblattText starts no row and adds to whichever row is current.
 */
namespace QuareTix.PV.Main.Presentation
{
  using global::System.Collections.Generic;
  using global::System.Drawing;

  public class ReportTable : List<ReportLine>
  {
    private const string TypeKey = "Typ";
    private const string NameKey = "Name";
    private const string Name1Key = "Name1";
    private const string Name2Key = "Name2";
    private const string Name3Key = "Name3";
    private const string Name4Key = "Name4";
    private const string Name5Key = "Name5";
    private const string Name6Key = "Name6";
    private const string PageBreak = "PageBreak";
    private const string Zwei = "Zwei";
    private const string Intertitle = "Intertitle";
    private const string TitelIntertitle = "TitelIntertitle";
    private const string Sec = "Sec";
    private const string SumRow = "SumRow";
    private const string Tit = "Tit";
    private const string TitelLine = "TitelLine";
    private const string LineTyp = "LineTyp";
    private const string LineValue = "LineValue";
    private const string PageFooter = "PageFooter";
    private const string Bold = "Bold";
    private const string TitelBold = "TitelBold";
    private const string BoldTwo = "BoldTwo";
    private const string TitelImage = "TitelImage";
    private const string Imgs = "Imgs";
    private const string Logo = "Logo";
    private const string Bilded = "Bilded";
    private const string Plans = "Plans";
    private const string CplanTxt = "CplanTxt";
    private const string PlanImage = "PlanImage";
    private const string SBisScaled = "SBisScaled";
    private const string Abbildung = "Abbildung";
    private const string ThreeBold = "ThreeBold";
    private const string Four = "Four";
    /// <summary>
    /// The row AddColumn writes to, replaced on each NewLine call. It stays null until the first
    /// row-starting call, so TitelblattText must follow one.
    /// </summary>
    private ReportLine currentLine;

    public void Umbruch()
    {
      NewLine(TypeKey, PageBreak);
    }

    /// <summary>
    /// Fills Name4 and Name5, whereas FettZweiSpalten uses Name1 and Name4 for its two values.
    /// </summary>
    public void ZweiSpalten(string text, string value)
    {
      NewLine(TypeKey, Zwei);
      AddColumn(Name4Key, text);
      AddColumn(Name5Key, value);
    }

    public void Zwischentitel(string text)
    {
      NewLine(TypeKey, Intertitle);
      AddColumn(NameKey, text);
    }

    public void TitelblattZwischentitel(string text)
    {
      NewLine(TypeKey, TitelIntertitle);
      AddColumn(Name1Key, text);
    }

    /// <summary>
    /// The row is appended directly and never becomes currentLine, so a later TitelblattText still
    /// writes to the last row started before this call.
    /// </summary>
    public void Variable(string name, object wert)
    {
      ReportLine line = new ReportLine(true);
      line.AddValue(name, wert);
      Add(line);
    }

    public void LLVariable(string name, object wert)
    {
      ReportLine line = new ReportLine(true);
      line.AddLLParameter(name, wert);
      Add(line);
    }

    /// <summary>
    /// SechsSpalten, SechsSummenZeile and SechsTitel fill the same keys, NameKey and Name2 to Name6
    /// with Name1 skipped, and differ only in their type tag.
    /// </summary>
    public void SechsSpalten(string text, string text1, string text2, string text3, string text4, string text5)
    {
      NewLine(TypeKey, Sec);
      AddColumn(NameKey, text);
      AddColumn(Name2Key, text1);
      AddColumn(Name3Key, text2);
      AddColumn(Name4Key, text3);
      AddColumn(Name5Key, text4);
      AddColumn(Name6Key, text5);
    }

    public void SechsSummenZeile(string text, string text1, string text2, string text3, string text4, string text5)
    {
      NewLine(TypeKey, SumRow);
      AddColumn(NameKey, text);
      AddColumn(Name2Key, text1);
      AddColumn(Name3Key, text2);
      AddColumn(Name4Key, text3);
      AddColumn(Name5Key, text4);
      AddColumn(Name6Key, text5);
    }

    public void SechsTitel(string text, string text1, string text2, string text3, string text4, string text5)
    {
      NewLine(TypeKey, Tit);
      AddColumn(NameKey, text);
      AddColumn(Name2Key, text1);
      AddColumn(Name3Key, text2);
      AddColumn(Name4Key, text3);
      AddColumn(Name5Key, text4);
      AddColumn(Name6Key, text5);
    }

    /// <summary>
    /// Name2 holds the fixed marker "LineValue" rather than caller text; Linie writes the same
    /// marker under a different type tag.
    /// </summary>
    public void TitelblattLinie()
    {
      NewLine(TypeKey, TitelLine);
      AddColumn(Name2Key, LineValue);
    }

    public void Linie()
    {
      NewLine(TypeKey, LineTyp);
      AddColumn(Name2Key, LineValue);
    }

    public void Fusszeile(string text)
    {
      NewLine(TypeKey, PageFooter);
      AddColumn(Name2Key, text);
    }

    private void AddColumn(string a, object b)
    {
      currentLine.AddValue(a, b);
    }

    /// <summary>
    /// The row is appended before its type column is written, so even a row whose value-writing
    /// call throws is already in the list. The type is always the row's first value.
    /// </summary>
    private void NewLine(string a, object b)
    {
      currentLine = new ReportLine(false);
      Add(currentLine);
      AddColumn(a, b);
    }

    public void FettText(string text)
    {
      NewLine(TypeKey, Bold);
      AddColumn(Name2Key, text);
    }

    public void TitelblattFettText(string text)
    {
      NewLine(TypeKey, TitelBold);
      AddColumn(Name1Key, text);
    }

    /// <summary>
    /// Adds Name1 to the last started row. After TitelblattFettText("A"), a call with "B" writes
    /// Name1 again on that same row, and ReportLine.AddValue decides what a repeated key does.
    /// </summary>
    public void TitelblattText(string text)
    {
      AddColumn(Name1Key, text);
    }

    public void FettZweiSpalten(string text, string value)
    {
      NewLine(TypeKey, BoldTwo);
      AddColumn(Name1Key, text);
      AddColumn(Name4Key, value);
    }

    /// <summary>
    /// Always asks for a visible image, but the overload below still hides a null image.
    /// </summary>
    public void Bild(Image bild)
    {
      Bild(bild, true);
    }

    /// <summary>
    /// A null bitmap becomes a 2 by 2 placeholder and forces isVisible to false. The row therefore
    /// always carries an image under Bilded, and Logo tells whether to show it.
    /// </summary>
    public void Titelbild(Bitmap bild, bool isVisible)
    {
      if (bild == null)
      {
        isVisible = false;
        bild = new Bitmap(2, 2);
      }

      NewLine(TypeKey, TitelImage);
      AddColumn(Logo, isVisible);
      AddColumn(Bilded, bild);
    }

    public void Bild(Image bild, bool isVisible)
    {
      if (bild == null)
      {
        isVisible = false;
        bild = new Bitmap(2, 2);
      }

      NewLine(TypeKey, Imgs);
      AddColumn(Logo, isVisible);
      AddColumn(Bilded, bild);
    }

    public void PlanText(string text)
    {
      NewLine(TypeKey, Plans);
      AddColumn(CplanTxt, text);
    }

    /// <summary>
    /// Visibility here comes only from whether bild is null. A non-null bitmap is always visible,
    /// and null gives the hidden 2 by 2 placeholder. Columns are written in a different order than
    /// in Bild.
    /// </summary>
    public void PlanBild(Bitmap bild, bool isScaled)
    {
      bool isVisible = true;
      if (bild == null)
      {
        isVisible = false;
        bild = new Bitmap(2, 2);
      }

      NewLine(TypeKey, PlanImage);
      AddColumn(Bilded, bild);
      AddColumn(SBisScaled, isScaled);
      AddColumn(Logo, isVisible);
    }

    /// <summary>
    /// Uses the same CplanTxt key as PlanText; only the type tag tells caption rows from plan text
    /// rows.
    /// </summary>
    public void Abbildungstext(string text)
    {
      NewLine(TypeKey, Abbildung);
      AddColumn(CplanTxt, text);
    }

    public void DreiSpaltenFett(string text, string text1, string text2)
    {
      NewLine(TypeKey, ThreeBold);
      AddColumn(NameKey, text);
      AddColumn(Name2Key, text1);
      AddColumn(Name3Key, text2);
    }

    public void VierSpalten(string text, string text1, string text2, string text3)
    {
      NewLine(TypeKey, Four);
      AddColumn(NameKey, text);
      AddColumn(Name2Key, text1);
      AddColumn(Name3Key, text2);
      AddColumn(Name4Key, text3);
    }
  }
}
