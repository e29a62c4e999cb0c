// Stand-in for the engine's SECS-II item layer: one item tree, its encoding (SEMI E5) and its text forms.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace DshEngClass
{
    /// <summary>One SECS-II item. Data holds the elements in this machine's byte order; A holds its text bytes.</summary>
    internal sealed class SecsItem
    {
        public int Format;
        public byte[] Data = new byte[0];
        public List<SecsItem> Items = new List<SecsItem>();

        public const int L = 0, B = 8, BOOLEAN = 9, A = 16, I8 = 24, I1 = 25, I2 = 26, I4 = 28,
                         F8 = 32, F4 = 36, U8 = 40, U1 = 41, U2 = 42, U4 = 44;

        static readonly Dictionary<int, string> names = new Dictionary<int, string> {
            { L, "L" }, { B, "B" }, { BOOLEAN, "BOOLEAN" }, { A, "A" }, { I8, "I8" }, { I1, "I1" }, { I2, "I2" },
            { I4, "I4" }, { F8, "F8" }, { F4, "F4" }, { U8, "U8" }, { U1, "U1" }, { U2, "U2" }, { U4, "U4" } };

        public static string FormatName(int format)
        {
            string s;
            return names.TryGetValue(format, out s) ? s : "?" + format;
        }

        public static int FormatCode(string name)
        {
            foreach (var kv in names) if (string.Equals(kv.Value, name, StringComparison.OrdinalIgnoreCase)) return kv.Key;
            if (string.Equals(name, "BOOL", StringComparison.OrdinalIgnoreCase)) return BOOLEAN;
            return -1;
        }

        public static bool IsFormat(int format) { return names.ContainsKey(format); }

        public static int ElementSize(int format)
        {
            switch (format)
            {
                case I8: case U8: case F8: return 8;
                case I4: case U4: case F4: return 4;
                case I2: case U2: return 2;
                case L: return 0;
                default: return 1;
            }
        }

        /// <summary>Element count: list members, or data elements.</summary>
        public int Count { get { return Format == L ? Items.Count : Data.Length / ElementSize(Format); } }

        public SecsItem this[int i] { get { return Items[i]; } }

        public static SecsItem List(params SecsItem[] items) { return new SecsItem { Format = L, Items = items.ToList() }; }
        public static SecsItem List(IEnumerable<SecsItem> items) { return new SecsItem { Format = L, Items = items.ToList() }; }
        public static SecsItem Ascii(string s) { return new SecsItem { Format = A, Data = Encoding.UTF8.GetBytes(s ?? "") }; }
        public static SecsItem Raw(int format, byte[] data) { return new SecsItem { Format = format, Data = data }; }
        public static SecsItem Binary(params byte[] b) { return new SecsItem { Format = B, Data = b }; }

        /// <summary>A numeric item of the given format holding one value.</summary>
        public static SecsItem Number(int format, long value) { return Raw(format, ValueBytes(format, value.ToString(CultureInfo.InvariantCulture))); }

        public string Text { get { return Encoding.UTF8.GetString(Data); } }

        /// <summary>Element i as text (numbers, TRUE/FALSE, B as 0x..).</summary>
        public string ElementText(int i) { return ElementText(Format, Data, i * ElementSize(Format)); }

        /// <summary>Element i as a whole number, for ids and codes of any numeric format.</summary>
        public long ToLong(int i = 0)
        {
            if (Format == A) return long.Parse(Text.Trim(), CultureInfo.InvariantCulture);
            if (Count <= i) throw new FormatException("no element " + i);
            int off = i * ElementSize(Format);
            switch (Format)
            {
                case F4: return (long)BitConverter.ToSingle(Data, off);
                case F8: return (long)BitConverter.ToDouble(Data, off);
                case U8: return (long)BitConverter.ToUInt64(Data, off);
                default: return long.Parse(ElementText(Format, Data, off).Replace("0x", ""),
                    Format == B ? NumberStyles.HexNumber : NumberStyles.Integer, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>The item's value as text: A as its string, others as their elements separated by blanks.</summary>
        public string ValueText()
        {
            if (Format == A) return Text;
            if (Format == L) return "L[" + Items.Count + "]";
            return ValuesText(Format, Data, Count);
        }

        public static string ValuesText(int format, byte[] data, int count)
        {
            if (format == A) return Encoding.UTF8.GetString(data, 0, Math.Min(count, data.Length));
            var sb = new StringBuilder();
            int es = ElementSize(format);
            for (int i = 0; i < count && (i + 1) * es <= data.Length; i++)
            {
                if (i > 0) sb.Append(' ');
                sb.Append(ElementText(format, data, i * es));
            }
            return sb.ToString();
        }

        public static string ElementText(int format, byte[] d, int off)
        {
            var ci = CultureInfo.InvariantCulture;
            switch (format)
            {
                case B: return "0x" + d[off].ToString("X2");
                case BOOLEAN: return d[off] != 0 ? "TRUE" : "FALSE";
                case A: return ((char)d[off]).ToString();
                case I1: return ((sbyte)d[off]).ToString(ci);
                case U1: return d[off].ToString(ci);
                case I2: return BitConverter.ToInt16(d, off).ToString(ci);
                case U2: return BitConverter.ToUInt16(d, off).ToString(ci);
                case I4: return BitConverter.ToInt32(d, off).ToString(ci);
                case U4: return BitConverter.ToUInt32(d, off).ToString(ci);
                case I8: return BitConverter.ToInt64(d, off).ToString(ci);
                case U8: return BitConverter.ToUInt64(d, off).ToString(ci);
                case F4: return BitConverter.ToSingle(d, off).ToString("R", ci);
                case F8: return BitConverter.ToDouble(d, off).ToString("R", ci);
            }
            return "";
        }

        /// <summary>Text to element bytes of a format: A as its text, others as blank-separated elements.
        /// Throws FormatException or OverflowException on text the format cannot hold.</summary>
        public static byte[] ValueBytes(int format, string text)
        {
            text = text ?? "";
            if (format == A) return Encoding.UTF8.GetBytes(text);
            var ci = CultureInfo.InvariantCulture;
            var outb = new List<byte>();
            foreach (var t in text.Split(new[] { ' ', '\t', ',' }, StringSplitOptions.RemoveEmptyEntries))
            {
                switch (format)
                {
                    case B:
                        outb.Add(t.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                            ? byte.Parse(t.Substring(2), NumberStyles.HexNumber, ci) : byte.Parse(t, ci));
                        break;
                    case BOOLEAN:
                        if (string.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase) || t == "1") outb.Add(1);
                        else if (string.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase) || t == "0") outb.Add(0);
                        else throw new FormatException("not a BOOLEAN: " + t);
                        break;
                    case I1: outb.Add((byte)sbyte.Parse(t, ci)); break;
                    case U1: outb.Add(byte.Parse(t, ci)); break;
                    case I2: outb.AddRange(BitConverter.GetBytes(short.Parse(t, ci))); break;
                    case U2: outb.AddRange(BitConverter.GetBytes(ushort.Parse(t, ci))); break;
                    case I4: outb.AddRange(BitConverter.GetBytes(int.Parse(t, ci))); break;
                    case U4: outb.AddRange(BitConverter.GetBytes(uint.Parse(t, ci))); break;
                    case I8: outb.AddRange(BitConverter.GetBytes(long.Parse(t, ci))); break;
                    case U8: outb.AddRange(BitConverter.GetBytes(ulong.Parse(t, ci))); break;
                    case F4: outb.AddRange(BitConverter.GetBytes(float.Parse(t, ci))); break;
                    case F8: outb.AddRange(BitConverter.GetBytes(double.Parse(t, ci))); break;
                    default: throw new FormatException("format " + format + " has no elements");
                }
            }
            return outb.ToArray();
        }

        /// <summary>Element value as a double, for limit comparisons.</summary>
        public static double ElementDouble(int format, byte[] d, int off)
        {
            switch (format)
            {
                case F4: return BitConverter.ToSingle(d, off);
                case F8: return BitConverter.ToDouble(d, off);
                case U8: return BitConverter.ToUInt64(d, off);
                case B: case BOOLEAN: return d[off];
                default: return double.Parse(ElementText(format, d, off).Replace("0x", "") , CultureInfo.InvariantCulture);
            }
        }

        // ---- SECS-II encoding ----

        public byte[] Encode()
        {
            var ms = new List<byte>();
            EncodeTo(ms);
            return ms.ToArray();
        }

        void EncodeTo(List<byte> o)
        {
            int len = Format == L ? Items.Count : Data.Length;
            int nb = len > 0xFFFF ? 3 : len > 0xFF ? 2 : 1;
            o.Add((byte)((Format << 2) | nb));
            for (int i = nb - 1; i >= 0; i--) o.Add((byte)(len >> (8 * i)));
            if (Format == L) { foreach (var it in Items) it.EncodeTo(o); return; }
            int es = ElementSize(Format);
            for (int i = 0; i < Data.Length; i += es)
                for (int j = es - 1; j >= 0; j--) o.Add(Data[i + j]);   // big-endian on the wire
        }

        /// <summary>Parses a whole message body; null for an empty body. Throws FormatException when malformed.</summary>
        public static SecsItem Decode(byte[] body)
        {
            if (body == null || body.Length == 0) return null;
            int pos = 0;
            var item = DecodeAt(body, ref pos);
            if (pos != body.Length) throw new FormatException("trailing bytes in SECS-II body");
            return item;
        }

        static SecsItem DecodeAt(byte[] b, ref int pos)
        {
            if (pos >= b.Length) throw new FormatException("SECS-II body ends inside an item");
            int fb = b[pos++];
            int format = fb >> 2, nb = fb & 3;
            if (nb == 0 || !IsFormat(format) || pos + nb > b.Length) throw new FormatException("bad SECS-II item header");
            int len = 0;
            for (int i = 0; i < nb; i++) len = (len << 8) | b[pos++];
            var item = new SecsItem { Format = format };
            if (format == L)
            {
                for (int i = 0; i < len; i++) item.Items.Add(DecodeAt(b, ref pos));
                return item;
            }
            int es = ElementSize(format);
            if (len % es != 0 || pos + len > b.Length) throw new FormatException("bad SECS-II item length");
            item.Data = new byte[len];
            for (int i = 0; i < len; i += es)
                for (int j = 0; j < es; j++) item.Data[i + j] = b[pos + i + es - 1 - j];
            pos += len;
            return item;
        }
    }
}
