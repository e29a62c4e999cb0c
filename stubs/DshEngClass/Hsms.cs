// Stand-in for the engine's HSMS layer (SEMI E37): one TCP connection, passive or active, select, linktest,
// separate, data messages with system bytes and the T3 reply timeout.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace DshEngClass
{
    internal sealed class HsmsMessage
    {
        public ushort SessionId;
        public int Stream, Function;
        public bool WBit;
        public byte SType;
        public uint SystemBytes;
        public byte[] Body = new byte[0];

        public string Name { get { return "S" + Stream + "F" + Function; } }
        public SecsItem Item { get { return SecsItem.Decode(Body); } }
    }

    internal sealed class HsmsConnection : IDisposable
    {
        const byte ST_DATA = 0, ST_SELECT_REQ = 1, ST_SELECT_RSP = 2, ST_DESELECT_REQ = 3, ST_DESELECT_RSP = 4,
                   ST_LINKTEST_REQ = 5, ST_LINKTEST_RSP = 6, ST_SEPARATE = 9;

        readonly bool passive;
        readonly string ip;
        readonly int port;
        readonly ushort deviceId;
        public int T3 = 45, T5 = 10, T6 = 5;

        TcpListener listener;
        TcpClient client;
        NetworkStream stream;
        readonly object writeLock = new object();
        readonly Dictionary<uint, Pending> pending = new Dictionary<uint, Pending>();
        int nextSystemBytes = 1;
        volatile bool running;
        volatile bool selected;

        class Pending { public HsmsMessage Reply; public readonly ManualResetEvent Done = new ManualResetEvent(false); }

        /// <summary>Data primaries from the peer, raised on the receive thread.</summary>
        public event Action<HsmsMessage> PrimaryReceived;
        /// <summary>Every data message, with true when this side sent it.</summary>
        public event Action<HsmsMessage, bool> DataMessage;
        /// <summary>Raised when the connection becomes selected or stops being selected.</summary>
        public event Action<bool> SelectionChanged;

        public HsmsConnection(bool passive, string ip, int port, ushort deviceId)
        {
            this.passive = passive; this.ip = ip; this.port = port; this.deviceId = deviceId;
        }

        public bool Selected { get { return selected; } }

        public void Start()
        {
            running = true;
            if (passive)
            {
                listener = new TcpListener(IPAddress.Parse(ip), port);
                listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                listener.Start();
            }
            new Thread(ConnectLoop) { IsBackground = true, Name = "hsms" }.Start();
        }

        public void Stop()
        {
            running = false;
            try { if (selected) SendControl(ST_SEPARATE, 0, NewSystemBytes()); } catch (Exception) { }
            Close();
            try { if (listener != null) listener.Stop(); } catch (Exception) { }
        }

        public void Dispose() { Stop(); }

        void ConnectLoop()
        {
            while (running)
            {
                try
                {
                    TcpClient c;
                    if (passive) c = listener.AcceptTcpClient();
                    else { c = new TcpClient(); c.Connect(ip, port); }
                    c.NoDelay = true;
                    lock (writeLock) { client = c; stream = c.GetStream(); }
                    if (!passive) SendControl(ST_SELECT_REQ, 0, NewSystemBytes());
                    ReceiveLoop(stream);
                }
                catch (Exception) { }
                Close();
                if (running && !passive) Thread.Sleep(T5 * 1000);
            }
        }

        void Close()
        {
            bool was = selected;
            selected = false;
            lock (writeLock)
            {
                try { if (client != null) client.Close(); } catch (Exception) { }
                client = null; stream = null;
            }
            lock (pending) foreach (var p in pending.Values) p.Done.Set();
            if (was && SelectionChanged != null) SelectionChanged(false);
        }

        static byte[] ReadExact(Stream s, int n)
        {
            var b = new byte[n];
            int got = 0;
            while (got < n)
            {
                int r = s.Read(b, got, n - got);
                if (r <= 0) throw new IOException("connection closed");
                got += r;
            }
            return b;
        }

        void ReceiveLoop(NetworkStream s)
        {
            while (running)
            {
                var lb = ReadExact(s, 4);
                int len = (lb[0] << 24) | (lb[1] << 16) | (lb[2] << 8) | lb[3];
                if (len < 10) throw new IOException("bad HSMS length");
                var h = ReadExact(s, 10);
                var m = new HsmsMessage
                {
                    SessionId = (ushort)((h[0] << 8) | h[1]),
                    WBit = (h[2] & 0x80) != 0,
                    Stream = h[2] & 0x7F,
                    Function = h[3],
                    SType = h[5],
                    SystemBytes = (uint)((h[6] << 24) | (h[7] << 16) | (h[8] << 8) | h[9]),
                    Body = ReadExact(s, len - 10),
                };
                switch (m.SType)
                {
                    case ST_SELECT_REQ:
                        SendControl(ST_SELECT_RSP, 0, m.SystemBytes);
                        SetSelected();
                        break;
                    case ST_SELECT_RSP:
                        if (h[3] == 0) SetSelected();
                        break;
                    case ST_DESELECT_REQ:
                        SendControl(ST_DESELECT_RSP, 0, m.SystemBytes);
                        selected = false;
                        if (SelectionChanged != null) SelectionChanged(false);
                        break;
                    case ST_LINKTEST_REQ:
                        SendControl(ST_LINKTEST_RSP, 0, m.SystemBytes);
                        break;
                    case ST_SEPARATE:
                        return;
                    case ST_DATA:
                        if (DataMessage != null) DataMessage(m, false);
                        Pending p = null;
                        if (m.Function % 2 == 0 || m.Function == 0)
                            lock (pending) if (pending.TryGetValue(m.SystemBytes, out p)) pending.Remove(m.SystemBytes);
                        if (p != null) { p.Reply = m; p.Done.Set(); }
                        else if (m.Function % 2 == 1 && PrimaryReceived != null)
                        {
                            // A handler's failure must not drop the connection.
                            try { PrimaryReceived(m); } catch (Exception) { }
                        }
                        break;
                }
            }
        }

        void SetSelected()
        {
            selected = true;
            if (SelectionChanged != null) SelectionChanged(true);
        }

        uint NewSystemBytes() { return (uint)Interlocked.Increment(ref nextSystemBytes); }

        void Write(byte[] header, byte[] body, HsmsMessage data = null)
        {
            int len = 10 + body.Length;
            var frame = new byte[4 + len];
            frame[0] = (byte)(len >> 24); frame[1] = (byte)(len >> 16); frame[2] = (byte)(len >> 8); frame[3] = (byte)len;
            Buffer.BlockCopy(header, 0, frame, 4, 10);
            Buffer.BlockCopy(body, 0, frame, 14, body.Length);
            lock (writeLock)
            {
                if (stream == null) throw new IOException("not connected");
                if (data != null && DataMessage != null) DataMessage(data, true);
                stream.Write(frame, 0, frame.Length);
            }
        }

        void SendControl(byte stype, byte status, uint sb)
        {
            Write(new byte[] { 0xFF, 0xFF, 0, status, 0, stype, (byte)(sb >> 24), (byte)(sb >> 16), (byte)(sb >> 8), (byte)sb }, new byte[0]);
        }

        void SendData(HsmsMessage m)
        {
            Write(new byte[] { (byte)(m.SessionId >> 8), (byte)m.SessionId, (byte)((m.WBit ? 0x80 : 0) | m.Stream), (byte)m.Function,
                               0, ST_DATA, (byte)(m.SystemBytes >> 24), (byte)(m.SystemBytes >> 16), (byte)(m.SystemBytes >> 8), (byte)m.SystemBytes }, m.Body, m);
        }

        /// <summary>Sends a primary. With the W-bit it blocks until the reply and returns it, or null after T3 or
        /// a lost connection. Throws IOException when not selected.</summary>
        public HsmsMessage Send(int s, int f, bool wbit, byte[] body)
        {
            if (!selected) throw new IOException("HSMS not selected");
            var m = new HsmsMessage { SessionId = deviceId, Stream = s, Function = f, WBit = wbit, SystemBytes = NewSystemBytes(), Body = body ?? new byte[0] };
            if (!wbit) { SendData(m); return null; }
            var p = new Pending();
            lock (pending) pending[m.SystemBytes] = p;
            try { SendData(m); }
            catch (IOException) { lock (pending) pending.Remove(m.SystemBytes); throw; }
            p.Done.WaitOne(T3 * 1000);
            lock (pending) pending.Remove(m.SystemBytes);
            return p.Reply;
        }

        public HsmsMessage Send(int s, int f, bool wbit, SecsItem item) { return Send(s, f, wbit, item == null ? null : item.Encode()); }

        /// <summary>Sends the secondary of a received primary (function 0 aborts the transaction).</summary>
        public void Reply(uint systemBytes, int s, int f, byte[] body)
        {
            SendData(new HsmsMessage { SessionId = deviceId, Stream = s, Function = f, SystemBytes = systemBytes, Body = body ?? new byte[0] });
        }
    }
}
