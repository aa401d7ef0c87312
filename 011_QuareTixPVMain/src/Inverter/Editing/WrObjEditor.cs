/*
 * Applies edits to the one WrObj given at construction: it swaps the inverter, copies the object
 * into another PvSystem, or sets Haeufigkeit from text.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Inverter.Editing
{
  /// <summary>
  /// Edits a single <see cref="WrObj"/>.
  /// </summary>
	class WrObjEditor
	{
    private readonly WrObj wrObj;

    public WrObjEditor(WrObj aWrObj)
    {
      wrObj = aWrObj;
    }

    public void ChangeInverter(Products_PVInvGridConn inverter)
    {
      wrObj.Inverter = new InverterWrapper(inverter);
      // Runs after the new inverter is assigned, so it works against the new inverter.
      wrObj.AngleichenMppListe();
    }

    public void CopyTo(PvSystem pvSystem)
    {
      WrObj newWr = new WrObj();
      // newWr passes its own WrGuid, so the copy keeps that id.
      newWr.Copy(wrObj, newWr.WrGuid);
      pvSystem.Add(newWr);
    }

    public bool SetHaeufigkeit(string text)
    {
      int haeuf;
      try
      {
        haeuf = Convert.ToInt32(text);
        // The range is 1 to 10000 inclusive. "0" or "10001" return false, and text that is not a
        // number throws and returns false. In both cases wrObj is left unchanged.
        if (haeuf < 1 || haeuf > 10000) return false;
      }
      catch
      {
        return false;
      }

      wrObj.Haeufigkeit = haeuf;
      return true;
    }
  }
}
