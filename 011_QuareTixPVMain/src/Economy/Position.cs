/*
 * A table row: its cell strings in list order, plus a caption.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Economy
{
    public class Position : List<string>
    {
        public String BeschreibenderText { get; set; }
    }
}
