// Stand-in for the vendor's GEM engine (part: debug trace, class counters, window messages, message logs).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace DshEngClass
{
    /// <summary>Class trace: per-class new/Dispose/finalize counts and trace text sent to the debug window.</summary>
    public static partial class DshDebug
    {
        /// <summary>Window that receives trace text, and the message number: WParam = ANSI text, valid while the message runs.</summary>
        public static IntPtr trace_form_handle;
        public static int trace_WM;

        /// <summary>The engine's classes in name order (the class index of the other calls).</summary>
        static readonly string[] class_names = typeof(DshDebug).Assembly.GetExportedTypes()
            .Where(t => t.IsClass && !t.IsAbstract && !t.IsNested && !typeof(Delegate).IsAssignableFrom(t))
            .Select(t => t.Name).OrderBy(n => n, StringComparer.Ordinal).ToArray();
        static readonly Dictionary<string, int> class_index = class_names.Select((n, i) => new { n, i }).ToDictionary(x => x.n, x => x.i);
        static readonly int[] n_new = new int[class_names.Length], n_dispose = new int[class_names.Length], n_free = new int[class_names.Length];
        static readonly bool[] trace_flag = new bool[class_names.Length];
        static volatile bool log_all, trace_log;

        public static void init_DshDebug()
        {
            lock (n_new)
            {
                Array.Clear(n_new, 0, n_new.Length); Array.Clear(n_dispose, 0, n_dispose.Length); Array.Clear(n_free, 0, n_free.Length);
                Array.Clear(trace_flag, 0, trace_flag.Length);
            }
            log_all = trace_log = false;
        }

        public static string get_class_name(int index) { return index >= 0 && index < class_names.Length ? class_names[index] : ""; }

        /// <summary>On: every class event is written to the trace window.</summary>
        public static void enable_log(bool on) { log_all = on; }
        /// <summary>On: events of the classes whose trace flag is set are written to the trace window.</summary>
        public static void enable_trace_log(bool on) { trace_log = on; }

        public static void set_trace_flag(int index, bool on) { if (index >= 0 && index < trace_flag.Length) trace_flag[index] = on; }
        public static bool get_trace_flag(int index) { return index >= 0 && index < trace_flag.Length && trace_flag[index]; }

        /// <summary>0 and the counts of constructions, Dispose calls and finalizations; -1 for an unknown class index.</summary>
        public static int get_trace_count(int index, ref int new_count, ref int dispose_count, ref int free_count)
        {
            if (index < 0 || index >= class_names.Length) return -1;
            lock (n_new) { new_count = n_new[index]; dispose_count = n_dispose[index]; free_count = n_free[index]; }
            return 0;
        }

        public static void reset_trace_count(int index)
        {
            if (index < 0 || index >= class_names.Length) return;
            lock (n_new) n_new[index] = n_dispose[index] = n_free[index] = 0;
        }

        internal static int on_new(Type t) { count(t, n_new, "new"); return 0; }
        internal static void on_dispose(Type t) { count(t, n_dispose, "Dispose"); }
        internal static void on_free(Type t) { count(t, n_free, "finalize"); }

        static void count(Type t, int[] table, string what)
        {
            int i;
            if (!class_index.TryGetValue(t.Name, out i)) return;
            int n;
            lock (n_new) n = ++table[i];
            if (log_all || (trace_log && trace_flag[i])) write(t.Name + " " + what + " (" + n + ")\n");
        }

        /// <summary>Sends one text to the trace window: at once on its UI thread, queued to it from any other thread.</summary>
        internal static void write(string text)
        {
            IntPtr h = trace_form_handle;
            if (h == IntPtr.Zero) return;
            eng_lib.deliver(h, trace_WM, text);
        }
    }

    public static partial class eng_lib
    {
        static MethodInfo wnd_proc;

        static Control window(IntPtr h) { return h == IntPtr.Zero ? null : Control.FromHandle(h) ?? Control.FromChildHandle(h); }

        static IntPtr run(Control c, Message m)
        {
            object[] args = { m };
            if (wnd_proc == null)
                wnd_proc = typeof(Control).GetMethod("WndProc", BindingFlags.Instance | BindingFlags.NonPublic, null, new[] { typeof(Message).MakeByRefType() }, null);
            try { wnd_proc.Invoke(c, args); }
            catch (TargetInvocationException e) { Application.OnThreadException(e.InnerException ?? e); }
            return ((Message)args[0]).Result;
        }

        /// <summary>The window's procedure handles the message before this returns (on the window's UI thread).</summary>
        public static int SendMessage(IntPtr hwnd, int msg, int wParam, int lParam)
        {
            var c = window(hwnd);
            if (c == null || c.IsDisposed) return 0;
            var m = Message.Create(hwnd, msg, new IntPtr(wParam), new IntPtr(lParam));
            try { return (int)(c.InvokeRequired ? (IntPtr)c.Invoke((Func<IntPtr>)(() => run(c, m))) : run(c, m)); }
            catch (ObjectDisposedException) { return 0; }
            catch (InvalidOperationException) { return 0; }
        }

        /// <summary>A text message (WParam = ANSI copy): handled at once on the window's thread, queued from other
        /// threads so an engine thread never waits for a busy UI thread.</summary>
        internal static void deliver(IntPtr hwnd, int msg, string text)
        {
            var c = window(hwnd);
            if (c == null || c.IsDisposed) return;
            Action a = () =>
            {
                IntPtr p = Marshal.StringToHGlobalAnsi(text);
                try { if (!c.IsDisposed) run(c, Message.Create(hwnd, msg, p, IntPtr.Zero)); }
                finally { Marshal.FreeHGlobal(p); }
            };
            try { if (c.InvokeRequired) c.BeginInvoke(a); else a(); }
            catch (ObjectDisposedException) { }
            catch (InvalidOperationException) { }
        }

        /// <summary>Writes a hex dump (16 bytes a line with offsets) to the trace window, or to the console without one.</summary>
        public static void hex_dump(string title, IntPtr data, int length)
        {
            var sb = new StringBuilder(title + "  (" + length + " bytes)\n");
            if (data != IntPtr.Zero && length > 0)
            {
                var b = new byte[length];
                Marshal.Copy(data, b, 0, length);
                for (int off = 0; off < length; off += 16)
                {
                    sb.Append(off.ToString("X4")).Append(": ");
                    for (int i = off; i < off + 16; i++) sb.Append(i < length ? b[i].ToString("X2") + " " : "   ");
                    sb.Append(' ');
                    for (int i = off; i < off + 16 && i < length; i++) sb.Append(b[i] >= 0x20 && b[i] < 0x7F ? (char)b[i] : '.');
                    sb.Append('\n');
                }
            }
            if (DshDebug.trace_form_handle != IntPtr.Zero) DshDebug.write(sb.ToString());
            else Console.Write(sb.ToString());
        }

        /// <summary>S3F17 (L,5 DATAID CARRIERACTION CARRIERID PTN attrs): 1 when CARRIERACTION is a pod action (its name
        /// holds "Pod"), 0 for the carrier actions and any other, -1 when the body is not of that layout.</summary>
        public static int DshGetS3F17ActionObjectIndex(ref DSHMSG m)
        {
            var b = DshEngine.body_of(ref m);
            if (b == null || b.Format != SecsItem.L || b.Count != 5 || b[1].Format != SecsItem.A) return DshEngine.E_PARAM;
            return b[1].Text.IndexOf("Pod", StringComparison.OrdinalIgnoreCase) >= 0 ? 1 : 0;
        }
    }

    public static partial class HSMS
    {
        internal static volatile int socket_log;

        /// <summary>1: every HSMS data message is hex-dumped to the trace window (header and body); 0: off.</summary>
        public static void D_SetDebugMode(int on) { socket_log = on; DshEngine.debug_hook(); }
    }

    public partial class DshEngine
    {
        static volatile int debug_mode;
        HsmsConnection hooked;

        /// <summary>Bit 1: received messages, bit 2: sent messages, written as SML text to the trace window.</summary>
        public static int engine_debug_mode
        {
            get { return debug_mode; }
            set { debug_mode = value; debug_hook(); }
        }

        /// <summary>Attaches the message log to the current connection (once per connection).</summary>
        internal static void debug_hook()
        {
            var eng = current;
            if (eng == null) return;
            var h = eng.hsms;
            if (h == null || h == eng.hooked) return;
            eng.hooked = h;
            h.DataMessage += log_message;
        }

        static void log_message(HsmsMessage m, bool sent)
        {
            if ((debug_mode & (sent ? 2 : 1)) != 0)
            {
                string text;
                try { text = SmlText.Of(m.Item); } catch (FormatException) { text = "(malformed body)"; }
                DshDebug.write((sent ? "SEND " : "RECV ") + m.Name + (m.WBit ? " W" : "") + " sb=" + m.SystemBytes.ToString("X8")
                    + "\n" + (text == "" ? "" : text + "\n") + ".\n");
            }
            if (HSMS.socket_log != 0)
            {
                var frame = new byte[10 + m.Body.Length];
                frame[0] = (byte)(m.SessionId >> 8); frame[1] = (byte)m.SessionId;
                frame[2] = (byte)((m.WBit ? 0x80 : 0) | m.Stream); frame[3] = (byte)m.Function;
                for (int i = 0; i < 4; i++) frame[6 + i] = (byte)(m.SystemBytes >> (24 - 8 * i));
                Buffer.BlockCopy(m.Body, 0, frame, 10, m.Body.Length);
                var p = Marshal.AllocHGlobal(Math.Max(frame.Length, 1));
                try
                {
                    Marshal.Copy(frame, 0, p, frame.Length);
                    eng_lib.hex_dump((sent ? "socket send " : "socket recv ") + m.Name, p, frame.Length);
                }
                finally { Marshal.FreeHGlobal(p); }
            }
        }
    }

    /// <summary>SML text of an item tree, for the message log.</summary>
    internal static class SmlText
    {
        public static string Of(SecsItem it)
        {
            var sb = new StringBuilder();
            if (it != null) append(sb, it, 0);
            return sb.ToString();
        }

        static void append(StringBuilder sb, SecsItem it, int depth)
        {
            sb.Append(' ', depth * 2);
            if (it.Format == SecsItem.L)
            {
                sb.Append("<L[" + it.Count + "]");
                foreach (var x in it.Items) { sb.Append('\n'); append(sb, x, depth + 1); }
                if (it.Count > 0) { sb.Append('\n').Append(' ', depth * 2); }
                sb.Append('>');
                return;
            }
            sb.Append('<').Append(SecsItem.FormatName(it.Format)).Append('[').Append(it.Count).Append("] ");
            sb.Append(it.Format == SecsItem.A ? "\"" + it.Text + "\"" : it.ValueText()).Append('>');
        }
    }
}
