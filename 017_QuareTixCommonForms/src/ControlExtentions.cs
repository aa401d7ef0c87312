using System;
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
   /// <summary>
   /// Extensions to the Control class
   /// </summary>
   public static class ControlExtentions
   {
      /// <summary>
      /// Writes the bindings of this control, then of all children recursively; any exception is
      /// passed on to the caller, which stops writing the rest.
      /// </summary>
      public static void WriteDataBindings(this Control control)
      {
         try
         {
            foreach (Binding binding in control.DataBindings)
               binding.WriteValue();

            foreach (Control childControl in control.Controls)
               childControl.WriteDataBindings();
         }
         catch (Exception ex)
         {
            throw;
         }
      }
   }
}
