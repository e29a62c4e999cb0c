// Factory host stand-in: an active HSMS host that answers the equipment and sends primaries given as SML text.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using DshEngClass;

namespace Host
{
    public class Host
    {
        readonly HsmsConnection conn;
        readonly Dictionary<string, SecsItem> replies = new Dictionary<string, SecsItem>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, Queue<string>> received = new Dictionary<string, Queue<string>>(StringComparer.OrdinalIgnoreCase);
        readonly ManualResetEvent selectedEvent = new ManualResetEvent(false);
        readonly object outLock = new object();

        /// <summary>Where the traffic lines go ("-> " sent, "<- " received); null for none.</summary>
        public TextWriter Out = Console.Out;

        public Host(string ip, int port) : this(ip, port, 0) { }

        public Host(string ip, int port, ushort deviceId)
        {
            conn = new HsmsConnection(false, ip, port, deviceId);
            conn.T5 = 2;   // retry the connection every 2 s until the equipment listens
            conn.SelectionChanged += OnSelectionChanged;
            conn.DataMessage += (m, sent) => { if (!sent) Print("<- " + Line(m)); };
            conn.PrimaryReceived += OnPrimary;
        }

        /// <summary>Connects (retrying) and selects in the background.</summary>
        public void Start() { conn.Start(); }

        public void Stop() { conn.Stop(); }

        public bool Selected { get { return conn.Selected; } }

        /// <summary>Reply timeout of Send, in seconds (45 unless set).</summary>
        public int T3 { get { return conn.T3; } set { conn.T3 = value; } }

        public bool WaitSelected(int ms) { return conn.Selected || selectedEvent.WaitOne(ms) && conn.Selected; }

        /// <summary>Sends a primary written as an SML line; returns the reply as one SML line, "" without the
        /// W-bit, "T3 timeout" when no reply came. Throws FormatException on bad SML, IOException when not selected.</summary>
        public string Send(string smlLine)
        {
            int s, f; bool w; SecsItem item;
            Sml.ParseMessage(smlLine, out s, out f, out w, out item);
            if (!conn.Selected) throw new IOException("HSMS not selected");
            Print("-> " + Sml.PrintMessage(s, f, w, item));
            var reply = conn.Send(s, f, w, item);
            if (!w) return "";
            if (reply == null) { Print("T3 timeout"); return "T3 timeout"; }
            return Line(reply);
        }

        /// <summary>A canned secondary body for the equipment primary of that name, e.g. ("S6F11", "&lt;B 1&gt;");
        /// an empty body makes a header-only reply.</summary>
        public void SetReply(string messageName, string smlBody)
        {
            var item = Sml.Parse(smlBody);
            lock (replies) replies[messageName.Trim()] = item;
        }

        /// <summary>The next equipment primary of that name received since the last call for that name, as one
        /// SML line; null on timeout.</summary>
        public string WaitFor(string messageName, int ms)
        {
            var deadline = DateTime.UtcNow.AddMilliseconds(ms);
            lock (received)
            {
                for (;;)
                {
                    Queue<string> q;
                    if (received.TryGetValue(messageName.Trim(), out q) && q.Count > 0) return q.Dequeue();
                    int left = (int)(deadline - DateTime.UtcNow).TotalMilliseconds;
                    if (left <= 0) return null;
                    Monitor.Wait(received, left);
                }
            }
        }

        void OnSelectionChanged(bool on)
        {
            if (on) selectedEvent.Set(); else selectedEvent.Reset();
            Print(on ? "-- selected" : "-- not selected");
        }

        void OnPrimary(HsmsMessage m)
        {
            string line = Line(m);
            lock (received)
            {
                Queue<string> q;
                if (!received.TryGetValue(m.Name, out q)) received[m.Name] = q = new Queue<string>();
                q.Enqueue(line);
                Monitor.PulseAll(received);
            }
            if (!m.WBit) return;
            SecsItem body;
            bool canned;
            lock (replies) canned = replies.TryGetValue(m.Name, out body);
            if (!canned) body = DefaultReply(m);
            Print("-> " + Sml.PrintMessage(m.Stream, m.Function + 1, false, body));
            try { conn.Reply(m.SystemBytes, m.Stream, m.Function + 1, body == null ? null : body.Encode()); }
            catch (Exception e) { Print("reply failed: " + e.Message); }
        }

        static SecsItem DefaultReply(HsmsMessage m)
        {
            if (m.Stream == 1 && m.Function == 13) return SecsItem.List(SecsItem.Binary(0), SecsItem.List());
            if (m.Stream == 1 && m.Function == 1) return SecsItem.List();
            if (m.Stream == 2 && m.Function == 17) return SecsItem.Ascii(DateTime.Now.ToString("yyyyMMddHHmmssff"));
            return SecsItem.Binary(0);
        }

        static string Line(HsmsMessage m)
        {
            try { return Sml.PrintMessage(m.Stream, m.Function, m.WBit, m.Item); }
            catch (FormatException) { return Sml.PrintMessage(m.Stream, m.Function, m.WBit, null) + " (bad body: " + BitConverter.ToString(m.Body) + ")"; }
        }

        void Print(string line)
        {
            var o = Out;
            if (o == null) return;
            lock (outLock) o.WriteLine(line);
        }
    }
}
