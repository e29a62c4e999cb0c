// Factory host stand-in: SML text <-> SECS-II items, e.g. S2F41 W <L <A "START"> <L>>.
using System;
using System.Text;
using System.Text.RegularExpressions;
using DshEngClass;

namespace Host
{
    internal static class Sml
    {
        /// <summary>One item as one-line SML: A quoted, B as 0xNN, lists nested.</summary>
        public static string Print(SecsItem item)
        {
            if (item == null) return "";
            var sb = new StringBuilder();
            PrintTo(sb, item);
            return sb.ToString();
        }

        static void PrintTo(StringBuilder sb, SecsItem it)
        {
            sb.Append('<').Append(SecsItem.FormatName(it.Format));
            if (it.Format == SecsItem.L)
                foreach (var c in it.Items) { sb.Append(' '); PrintTo(sb, c); }
            else if (it.Format == SecsItem.A)
                sb.Append(" \"").Append(it.Text.Replace("\\", "\\\\").Replace("\"", "\\\"")).Append('"');
            else if (it.Count > 0)
                sb.Append(' ').Append(SecsItem.ValuesText(it.Format, it.Data, it.Count));
            sb.Append('>');
        }

        /// <summary>A message as one SML line: "S2F42 <...>", "S1F1 W".</summary>
        public static string PrintMessage(int s, int f, bool wbit, SecsItem item)
        {
            string head = "S" + s + "F" + f + (wbit ? " W" : "");
            return item == null ? head : head + " " + Print(item);
        }

        /// <summary>Parses one item; null for empty text. Throws FormatException.</summary>
        public static SecsItem Parse(string text)
        {
            text = (text ?? "").Trim();
            if (text.EndsWith(".")) text = text.Substring(0, text.Length - 1).TrimEnd();
            if (text.Length == 0) return null;
            int pos = 0;
            var item = ParseItem(text, ref pos);
            SkipWs(text, ref pos);
            if (pos != text.Length) throw new FormatException("text after the item at " + pos + ": " + text.Substring(pos));
            return item;
        }

        static readonly Regex msgRe = new Regex(@"^\s*S(\d+)F(\d+)(\s+W\b|\s*(?=<)|\s*$)\s*(.*)$", RegexOptions.IgnoreCase);

        /// <summary>Parses "S2F41 W <body>" (W and body optional). Throws FormatException.</summary>
        public static void ParseMessage(string line, out int s, out int f, out bool wbit, out SecsItem item)
        {
            var m = msgRe.Match(line ?? "");
            if (!m.Success) throw new FormatException("not an SML message line: " + line);
            s = int.Parse(m.Groups[1].Value);
            f = int.Parse(m.Groups[2].Value);
            wbit = m.Groups[3].Value.Trim().Length > 0;
            item = Parse(m.Groups[4].Value);
        }

        static void SkipWs(string t, ref int p) { while (p < t.Length && char.IsWhiteSpace(t[p])) p++; }

        static SecsItem ParseItem(string t, ref int p)
        {
            SkipWs(t, ref p);
            if (p >= t.Length || t[p] != '<') throw new FormatException("'<' expected at " + p);
            p++;
            SkipWs(t, ref p);
            int start = p;
            while (p < t.Length && char.IsLetterOrDigit(t[p])) p++;
            string name = t.Substring(start, p - start);
            int format = SecsItem.FormatCode(name);
            if (format < 0) throw new FormatException("unknown item format '" + name + "' at " + start);
            SkipWs(t, ref p);
            if (p < t.Length && t[p] == '[')   // optional [n] count, ignored
            {
                int close = t.IndexOf(']', p);
                if (close < 0) throw new FormatException("']' expected after " + p);
                p = close + 1;
            }
            if (format == SecsItem.L)
            {
                var list = SecsItem.List();
                for (;;)
                {
                    SkipWs(t, ref p);
                    if (p >= t.Length) throw new FormatException("'>' expected at end");
                    if (t[p] == '>') { p++; return list; }
                    list.Items.Add(ParseItem(t, ref p));
                }
            }
            if (format == SecsItem.A)
            {
                var sb = new StringBuilder();
                for (;;)
                {
                    SkipWs(t, ref p);
                    if (p >= t.Length) throw new FormatException("'>' expected at end");
                    if (t[p] == '>') { p++; return SecsItem.Ascii(sb.ToString()); }
                    if (t[p] != '"') throw new FormatException("quoted text expected at " + p);
                    for (p++; ; p++)
                    {
                        if (p >= t.Length) throw new FormatException("unterminated string");
                        if (t[p] == '"') { p++; break; }
                        if (t[p] == '\\' && p + 1 < t.Length) p++;
                        sb.Append(t[p]);
                    }
                }
            }
            int end = t.IndexOf('>', p);
            if (end < 0) throw new FormatException("'>' expected at end");
            byte[] data;
            try { data = SecsItem.ValueBytes(format, t.Substring(p, end - p)); }
            catch (OverflowException e) { throw new FormatException(e.Message + " at " + p, e); }
            p = end + 1;
            return SecsItem.Raw(format, data);
        }
    }
}
