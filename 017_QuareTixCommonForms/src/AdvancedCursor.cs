using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace QuareTix.Common.Forms
{
	/// <summary>
	/// zoom in cursor from disk, like zoom in and out in map-cursors.
	/// </summary>
   public class AdvancedCursor
   {
	  /// <summary>
	  /// create cursor from disk
	  /// </summary>
	  /// <param name="filename">complete name of cursor file</param>
	  /// <returns>cursor</returns>
      public static Cursor Create(string filename)
      {
         IntPtr handle = LoadCursorFromFile(filename);
         Cursor cursor;

         // A zero handle means LoadCursorFromFile failed, so the error is raised here instead of
         // wrapping an empty handle in a Cursor.
         if (!handle.Equals(IntPtr.Zero))
            cursor = new Cursor(handle);
         else throw new ApplicationException("Unable to create cursor in file " + filename);

         return cursor;
      }

      /// <summary>
      /// Win32 import that loads a cursor file from disk and returns its handle.
      /// </summary>
      [DllImport("User32.dll")] 
      private static extern IntPtr LoadCursorFromFile(String str);
   }
}
