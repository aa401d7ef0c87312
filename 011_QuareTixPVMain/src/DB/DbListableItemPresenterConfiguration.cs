/*
 * Holds the settings for a listable-item dialog: the caption, the columns to show, IDs that may
 * not be deleted, and two filter flags. The presenter reads these and writes back the chosen
 * columns and flags.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.DB;
namespace QuareTix.PV.Main.DB {
public class DbListableItemPresenterConfiguration {
    public DbListableItemPresenterConfiguration ( ) {
      VisibleColumns = new List<Guid>();
      NotDeleteableList = new List<Guid>();
    }

    public string FormCaption { get; set; }

    /// <summary>
    /// Items whose ID is in this list cannot be deleted from the dialog, even when they are not
    /// read-only.
    /// </summary>
    public List<Guid> NotDeleteableList { get; set; }

    /// <summary>
    /// Field IDs from the last confirmed dialog; when not empty, they replace the fields shown by
    /// default.
    /// </summary>
    public List<Guid> VisibleColumns { get; set; }

    public bool OnlyUserDefinedDataSets { get; set; }

    public bool WithNotAvailableDataSets { get; set; }

  }

}
