// Stand-in for ActiveUp.RTF Html2Rtf: converts an HTML fragment to an RTF document.
// Handles text and entities, b/strong, i/em, u, s/strike, sub/sup, font (face, size, color),
// inline style (font-weight, font-style, text-decoration, color, font-size, font-family),
// headings, p/div (align), br, ul/ol/li, and tables (one RTF row per tr; cell widths from the
// td/table width attributes when PreserveTableWidth is set, else shared equally).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace ActiveUp.RTF
{
    public class Html2Rtf
    {
        private const int TextWidth = 9360; // twips across a 6.5in text column

        private static readonly Regex Token = new Regex(@"<!--.*?-->|<(script|style)[^>]*>.*?</\1\s*>|<(/?)([a-zA-Z][a-zA-Z0-9]*)([^>]*)>|[^<]+|<",
            RegexOptions.Singleline | RegexOptions.IgnoreCase);
        private static readonly Regex Attr = new Regex(@"([\w-]+)\s*=\s*(""[^""]*""|'[^']*'|[^\s>]+)");
        private static readonly int[] HtmlSizes = { 8, 10, 12, 14, 18, 24, 36 };

        private class Format
        {
            public string Tag;
            public bool Bold, Italic, Underline, Strike, Sub, Super;
            public int Font, HalfPoints = 24, Color;
            public Format Copy(string tag) { var f = (Format)MemberwiseClone(); f.Tag = tag; return f; }
        }

        private class Table { public int Width; public List<int> Cells = new List<int>(); public StringBuilder Row; }

        private readonly List<string> _fonts = new List<string>();
        private readonly List<string> _colors = new List<string>();
        private StringBuilder _body;
        private Stack<Format> _formats;
        private Stack<int> _lists;
        private Stack<Table> _tables;
        private bool _lineHasText, _pendingSpace;

        public bool PreserveTableWidth { get; set; }

        public string Parse(string html)
        {
            _fonts.Clear(); _fonts.Add("Times New Roman");
            _colors.Clear();
            _body = new StringBuilder();
            _formats = new Stack<Format>(); _formats.Push(new Format());
            _lists = new Stack<int>();
            _tables = new Stack<Table>();
            _lineHasText = false; _pendingSpace = false;

            foreach (Match m in Token.Matches(html ?? ""))
            {
                if (m.Value.StartsWith("<!--") || m.Groups[1].Success) continue;
                if (m.Groups[3].Success)
                {
                    string name = m.Groups[3].Value.ToLowerInvariant();
                    if (m.Groups[2].Value == "/") CloseTag(name); else OpenTag(name, Attributes(m.Groups[4].Value));
                }
                else Text(m.Value == "<" ? "<" : WebUtility.HtmlDecode(m.Value));
            }
            if (_lineHasText) Out("\\par\r\n");

            var rtf = new StringBuilder("{\\rtf1\\ansi\\ansicpg1252\\deff0{\\fonttbl");
            for (int i = 0; i < _fonts.Count; i++) rtf.Append("{\\f" + i + "\\fnil " + _fonts[i] + ";}");
            rtf.Append("}\r\n{\\colortbl ;");
            foreach (string c in _colors) rtf.Append(c + ";");
            rtf.Append("}\r\n\\pard\\plain ").Append(_body).Append("}");
            return rtf.ToString();
        }

        private static Dictionary<string, string> Attributes(string text)
        {
            var result = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match a in Attr.Matches(text))
                result[a.Groups[1].Value] = WebUtility.HtmlDecode(a.Groups[2].Value.Trim('"', '\''));
            return result;
        }

        private void Out(string rtf)
        {
            if (_tables.Count > 0 && _tables.Peek().Row != null) _tables.Peek().Row.Append(rtf); else _body.Append(rtf);
        }

        private void NewParagraph(string align)
        {
            if (_lineHasText) Out("\\par\r\n");
            string indent = _lists.Count > 0 ? "\\li" + (360 * _lists.Count) : "";
            Out("\\pard" + (_tables.Count > 0 ? "\\intbl" : "") + indent + Alignment(align) + " ");
            _lineHasText = false; _pendingSpace = false;
        }

        private static string Alignment(string align)
        {
            switch ((align ?? "").ToLowerInvariant())
            {
                case "center": return "\\qc";
                case "right": return "\\qr";
                case "justify": return "\\qj";
                default: return "\\ql";
            }
        }

        private void OpenTag(string name, Dictionary<string, string> attrs)
        {
            string value;
            switch (name)
            {
                case "br": Out("\\line "); _pendingSpace = false; return;
                case "p": case "div": case "h1": case "h2": case "h3": case "h4": case "h5": case "h6": case "blockquote":
                    attrs.TryGetValue("align", out value);
                    NewParagraph(value);
                    break;
                case "ul": _lists.Push(0); break;
                case "ol": _lists.Push(1); break;
                case "li":
                    NewParagraph(null);
                    string bullet = "\\bullet";
                    if (_lists.Count > 0 && _lists.Peek() > 0) { int n = _lists.Pop(); bullet = n + "."; _lists.Push(n + 1); }
                    Out("\\fi-360 " + bullet + "\\tab ");
                    break;
                case "table":
                    NewParagraph(null);
                    var table = new Table();
                    attrs.TryGetValue("width", out value);
                    table.Width = Twips(value, TextWidth, TextWidth);
                    _tables.Push(table);
                    break;
                case "tr":
                    if (_tables.Count > 0) { _tables.Peek().Row = new StringBuilder(); _tables.Peek().Cells.Clear(); }
                    break;
                case "td": case "th":
                    if (_tables.Count > 0)
                    {
                        attrs.TryGetValue("width", out value);
                        _tables.Peek().Cells.Add(PreserveTableWidth ? Twips(value, _tables.Peek().Width, 0) : 0);
                        Out("\\pard\\intbl ");
                        _lineHasText = false; _pendingSpace = false;
                    }
                    break;
            }
            Format f = _formats.Peek().Copy(name);
            switch (name)
            {
                case "b": case "strong": case "th": f.Bold = true; break;
                case "i": case "em": f.Italic = true; break;
                case "u": f.Underline = true; break;
                case "s": case "strike": case "del": f.Strike = true; break;
                case "sub": f.Sub = true; break;
                case "sup": f.Super = true; break;
                case "h1": case "h2": case "h3": case "h4": case "h5": case "h6":
                    f.Bold = true; f.HalfPoints = 2 * HtmlSizes[7 - (name[1] - '0')]; break;
                case "font":
                    if (attrs.TryGetValue("face", out value)) f.Font = FontIndex(value);
                    if (attrs.TryGetValue("size", out value)) f.HalfPoints = 2 * HtmlSize(value);
                    if (attrs.TryGetValue("color", out value)) f.Color = ColorIndex(value);
                    break;
            }
            if (attrs.TryGetValue("style", out value)) ApplyStyle(f, value);
            _formats.Push(f);
        }

        private void CloseTag(string name)
        {
            if (name == "br") return;
            // pop back to the matching open tag; a stray close tag changes nothing
            foreach (Format open in _formats)
            {
                if (open.Tag != name) continue;
                while (_formats.Peek().Tag != name) _formats.Pop();
                _formats.Pop();
                break;
            }
            switch (name)
            {
                case "p": case "div": case "h1": case "h2": case "h3": case "h4": case "h5": case "h6": case "blockquote": case "li":
                    if (_lineHasText) { Out("\\par\r\n"); _lineHasText = false; }
                    _pendingSpace = false;
                    break;
                case "ul": case "ol": if (_lists.Count > 0) _lists.Pop(); break;
                case "td": case "th": Out("\\cell "); _lineHasText = false; break;
                case "tr": EndRow(); break;
                case "table": if (_tables.Count > 0) { EndRow(); _tables.Pop(); } _lineHasText = false; break;
            }
        }

        private void EndRow()
        {
            Table t = _tables.Peek();
            if (t.Row == null) return;
            var def = new StringBuilder("\\trowd\\trgaph108");
            int given = 0, unsized = 0;
            foreach (int w in t.Cells) { if (w > 0) given += w; else unsized++; }
            int share = unsized > 0 ? Math.Max(t.Width - given, 0) / unsized : 0;
            int x = 0;
            foreach (int w in t.Cells) { x += w > 0 ? w : Math.Max(share, 360); def.Append("\\clbrdrt\\brdrs\\clbrdrl\\brdrs\\clbrdrb\\brdrs\\clbrdrr\\brdrs\\cellx" + x); }
            string row = t.Row.ToString();
            t.Row = null;
            _tables.Pop(); // the finished row goes to the enclosing table's row or the body
            Out(def + "\r\n" + row + "\\row\r\n");
            _tables.Push(t);
        }

        private void Text(string text)
        {
            if (_tables.Count > 0 && _tables.Peek().Row == null) return; // stray text between table tags
            var sb = new StringBuilder();
            foreach (char ch in text)
            {
                if (char.IsWhiteSpace(ch) && ch != '\u00a0') { if (_lineHasText || sb.Length > 0) _pendingSpace = true; continue; }
                if (_pendingSpace && (sb.Length > 0 || _lineHasText)) sb.Append(' ');
                _pendingSpace = false;
                if (ch == '\\' || ch == '{' || ch == '}') sb.Append('\\').Append(ch);
                else if (ch == '\u00a0') sb.Append("\\~");
                else if (ch > 127) sb.Append("\\u" + (short)ch + "?");
                else sb.Append(ch);
            }
            if (sb.Length == 0) return;
            Format f = _formats.Peek();
            Out("{" + (f.Bold ? "\\b" : "") + (f.Italic ? "\\i" : "") + (f.Underline ? "\\ul" : "") + (f.Strike ? "\\strike" : "")
                + (f.Sub ? "\\sub" : "") + (f.Super ? "\\super" : "") + "\\f" + f.Font + "\\fs" + f.HalfPoints
                + (f.Color > 0 ? "\\cf" + f.Color : "") + " " + sb + "}");
            _lineHasText = true;
        }

        private void ApplyStyle(Format f, string style)
        {
            foreach (string part in style.Split(';'))
            {
                int colon = part.IndexOf(':');
                if (colon < 0) continue;
                string key = part.Substring(0, colon).Trim().ToLowerInvariant();
                string value = part.Substring(colon + 1).Trim();
                string lower = value.ToLowerInvariant();
                switch (key)
                {
                    case "font-weight": f.Bold = lower.StartsWith("bold") || ParseNumber(lower) >= 600; break;
                    case "font-style": f.Italic = lower == "italic" || lower == "oblique"; break;
                    case "text-decoration": f.Underline = lower.Contains("underline"); f.Strike = lower.Contains("line-through"); break;
                    case "color": f.Color = ColorIndex(value); break;
                    case "font-family": f.Font = FontIndex(value.Split(',')[0]); break;
                    case "font-size":
                        double n = ParseNumber(lower);
                        if (lower.EndsWith("px")) n = n * 0.75;
                        if (n > 0) f.HalfPoints = (int)Math.Round(n * 2);
                        break;
                }
            }
        }

        private int FontIndex(string face)
        {
            face = face.Trim().Trim('"', '\'');
            int i = _fonts.FindIndex(s => string.Equals(s, face, StringComparison.OrdinalIgnoreCase));
            if (i < 0) { _fonts.Add(face); i = _fonts.Count - 1; }
            return i;
        }

        private int ColorIndex(string value)
        {
            System.Drawing.Color c;
            try { c = System.Drawing.ColorTranslator.FromHtml(value.Trim()); }
            catch (Exception) { return 0; }
            string entry = "\\red" + c.R + "\\green" + c.G + "\\blue" + c.B;
            int i = _colors.IndexOf(entry);
            if (i < 0) { _colors.Add(entry); i = _colors.Count - 1; }
            return i + 1;
        }

        private static int HtmlSize(string value)
        {
            value = value.Trim();
            int n = (int)ParseNumber(value);
            if (value.StartsWith("+")) n = 3 + n; else if (value.StartsWith("-")) n = 3 - n;
            return HtmlSizes[Math.Min(Math.Max(n, 1), 7) - 1];
        }

        // A width in twips: "50%" of the given whole, "200" or "200px" as pixels; otherwise the fallback.
        private static int Twips(string width, int whole, int fallback)
        {
            if (string.IsNullOrEmpty(width)) return fallback;
            double n = ParseNumber(width);
            if (n <= 0) return fallback;
            return width.Trim().EndsWith("%") ? (int)(whole * n / 100) : (int)(n * 15);
        }

        private static double ParseNumber(string text)
        {
            Match m = Regex.Match(text ?? "", @"[-+]?\d+(\.\d+)?");
            return m.Success ? Math.Abs(double.Parse(m.Value, CultureInfo.InvariantCulture)) : 0;
        }
    }
}
