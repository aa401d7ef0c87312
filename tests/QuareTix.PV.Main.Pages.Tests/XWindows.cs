using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>
    /// The windows of another program on the X display (Mono gives each control an X window named after its text,
    /// whose first child is its client area): found by name, clicked with the left mouse button and typed into.
    /// </summary>
    internal static class XWindows
    {
        [StructLayout(LayoutKind.Sequential, Size = 192)]
        private struct XButtonEvent
        {
            public int type;
            public IntPtr serial;
            public int send_event;
            public IntPtr display, window, root, subwindow, time;
            public int x, y, x_root, y_root;
            public uint state, button;
            public int same_screen;
        }

        [DllImport("libX11")] private static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11")] private static extern IntPtr XDefaultRootWindow(IntPtr display);
        [DllImport("libX11")] private static extern int XQueryTree(IntPtr display, IntPtr w, out IntPtr root, out IntPtr parent, out IntPtr children, out int count);
        [DllImport("libX11")] private static extern int XFetchName(IntPtr display, IntPtr w, out IntPtr name);
        [DllImport("libX11")] private static extern int XFree(IntPtr data);
        [DllImport("libX11")] private static extern int XSendEvent(IntPtr display, IntPtr w, bool propagate, IntPtr mask, ref XButtonEvent e);
        [DllImport("libX11")] private static extern int XFlush(IntPtr display);
        [DllImport("libX11")] private static extern IntPtr XSetErrorHandler(ErrorHandler handler);
        [DllImport("libX11")] private static extern IntPtr XStringToKeysym(string name);
        [DllImport("libX11")] private static extern byte XKeysymToKeycode(IntPtr display, IntPtr keysym);

        private delegate int ErrorHandler(IntPtr display, IntPtr error);

        // A window that goes away while it is looked at gives an X error, with which Xlib's own handler ends the process.
        private static readonly ErrorHandler IgnoreErrors = (display, error) => 0;
        private static readonly IntPtr Display = Open();

        private static IntPtr Open()
        {
            XSetErrorHandler(IgnoreErrors);
            return XOpenDisplay(IntPtr.Zero);
        }

        public static string Name(IntPtr w)
        {
            if (XFetchName(Display, w, out IntPtr name) == 0 || name == IntPtr.Zero) return null;
            string text = Marshal.PtrToStringAnsi(name);
            XFree(name);
            return text;
        }

        /// <summary>The first window whose name matches, on the display or within the given window, waited for up to a minute.</summary>
        public static IntPtr Find(Func<string, bool> name, IntPtr within = default(IntPtr))
        {
            for (int i = 0; i < 600; i++, Thread.Sleep(100))
            {
                IntPtr w = Find(within == IntPtr.Zero ? XDefaultRootWindow(Display) : within, name);
                if (w != IntPtr.Zero) return w;
            }
            throw new TimeoutException("no window on the display matches");
        }

        private static IntPtr Find(IntPtr w, Func<string, bool> name)
        {
            string text = Name(w);
            if (text != null && name(text)) return w;
            IntPtr found = IntPtr.Zero;
            XQueryTree(Display, w, out _, out _, out IntPtr children, out int count);
            for (int i = 0; i < count && found == IntPtr.Zero; i++)
                found = Find(Marshal.ReadIntPtr(children, i * IntPtr.Size), name);
            if (children != IntPtr.Zero) XFree(children);
            return found;
        }

        /// <summary>The first child's first child ... depth levels down.</summary>
        public static IntPtr FirstChild(IntPtr w, int depth)
        {
            for (; depth > 0; depth--)
            {
                XQueryTree(Display, w, out _, out _, out IntPtr children, out int count);
                if (count == 0) throw new InvalidOperationException("window without children");
                w = Marshal.ReadIntPtr(children);
                XFree(children);
            }
            return w;
        }

        public static void Click(IntPtr w, int x, int y)
        {
            foreach (bool press in new[] { true, false })
            {
                var e = new XButtonEvent { type = press ? 4 : 5, send_event = 1, display = Display, window = w, root = XDefaultRootWindow(Display),
                    x = x, y = y, state = press ? 0u : 0x100u, button = 1, same_screen = 1 };
                XSendEvent(Display, w, true, (IntPtr)(press ? 4 : 8), ref e);
                XFlush(Display);
                Thread.Sleep(100);
            }
        }

        /// <summary>Presses and releases the keys of the digits (a key event has a button event's layout, the key in place of the button).</summary>
        public static void Type(IntPtr w, string digits)
        {
            foreach (char digit in digits)
                foreach (bool press in new[] { true, false })
                {
                    var e = new XButtonEvent { type = press ? 2 : 3, send_event = 1, display = Display, window = w, root = XDefaultRootWindow(Display),
                        button = XKeysymToKeycode(Display, XStringToKeysym(digit.ToString())), same_screen = 1 };
                    XSendEvent(Display, w, true, (IntPtr)(press ? 1 : 2), ref e);
                    XFlush(Display);
                }
        }

        /// <summary>Focuses the editor, selects its text and types the digits over it, as a user does.</summary>
        public static void Type(System.Windows.Forms.Control editor, string digits)
        {
            editor.Focus();
            ((System.Windows.Forms.TextBoxBase)editor).SelectAll();
            Type(editor.Handle, digits);
            for (int i = 0; i < 10; i++)
            {
                Thread.Sleep(50);
                System.Windows.Forms.Application.DoEvents();
            }
        }
    }
}
