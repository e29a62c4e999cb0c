// Stand-in for the Windows API calls the programs make (USER32 SendMessage, dsheng4 S1F1 option): the managed half of libwin32shim.so.
using System;
using System.Reflection;
using System.Windows.Forms;

namespace Win32Shim
{
    /// <summary>Called by win32shim.c through Mono's embedding API.</summary>
    public static class Shim
    {
        static readonly MethodInfo wndProc = typeof(Control).GetMethod("WndProc",
            BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(Message).MakeByRefType() }, null);

        /// <summary>SendMessage: runs the window's WndProc on its UI thread and returns when it is done.</summary>
        public static long SendMessage(long hWnd, int msg, long wParam, long lParam)
        {
            IntPtr h = new IntPtr(hWnd);
            Control c = Control.FromHandle(h) ?? Control.FromChildHandle(h);
            if (c == null)
                return 0;
            Message m = Message.Create(h, msg, new IntPtr(wParam), new IntPtr(lParam));
            Func<IntPtr> run = () =>
            {
                object[] args = { m };
                try
                {
                    wndProc.Invoke(c, args);
                }
                catch (TargetInvocationException e)
                {
                    // As on Windows, an exception in a window procedure goes to the UI thread's handler.
                    Application.OnThreadException(e.InnerException ?? e);
                }
                return ((Message)args[0]).Result;
            };
            IntPtr result = c.InvokeRequired ? (IntPtr)c.Invoke(run) : run();
            return result.ToInt64();
        }

        /// <summary>dsheng4.dll _EngSetS1F1_OPTION@4.</summary>
        public static void SetS1F1Option(int flag)
        {
            DshEngClass.DshEngine.set_s1f1_option(flag);
        }
    }
}
