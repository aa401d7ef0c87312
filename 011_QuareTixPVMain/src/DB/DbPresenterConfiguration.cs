/*
 * Carries the settings for a database selection presenter: visible columns, a selection list with
 * a maximum count, filter check-box states, the selected product and a constraint manager.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.DB;
namespace QuareTix.PV.Main.DB {
public class DbPresenterConfiguration {
    public List< Guid > VisibleColumnList;

    public DbPresenterConfiguration ( ) {
      // Only this list is created here; SelectionList stays null until assigned.
      VisibleColumnList = new List< Guid > ( );
    }

    public bool CrcSelected { get; set; }

    public IConstraintManager IConstraintManager { get; set; }

    public Guid SelectedProduct { get; set; }

    public List< Guid > SelectionList { get; set; }

    public bool ShowSelection { get; set; }

    public int MaxNoSelectedItems { get; set; }

    public bool UserDefinedSelected { get; set; }

    public bool WithNotAvailableSelected { get; set; }

  }

}
