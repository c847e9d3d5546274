// Stand-in for Aspose.Words DocumentBuilder.InsertHtml: reads an HTML fragment through the builder.
// Handles text and entities, b/strong, i/em, u, s/strike/del, font (face, size, color), span and
// inline style (font-weight, font-style, text-decoration, color, font-size, font-family,
// text-align), p/div/blockquote (align), h1-h6 (Heading 1-6), br, ul/ol/li, tables (a table inside
// a cell is written as its text) and img (a local file, e.g. file:///C:/x.png).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;

namespace Aspose.Words
{
    internal class HtmlReader
    {
        /// <summary>
        /// Script and style elements are skipped whole, so CSS rules in a style block are never
        /// applied, unlike Aspose.Words, which applies them on import.
        /// </summary>
        private static readonly Regex Token = new Regex(@"<!--.*?-->|<(script|style)[^>]*>.*?</\1\s*>|<(/?)([a-zA-Z][a-zA-Z0-9]*)([^>]*)>|[^<]+|<",
            RegexOptions.Singleline | RegexOptions.IgnoreCase);
        private static readonly Regex Attr = new Regex(@"([a-zA-Z-]+)\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+))");
        private static readonly string[] Blocks = { "p", "div", "blockquote", "h1", "h2", "h3", "h4", "h5", "h6", "li", "center" };
        /// <summary>
        /// In this stub a, sup and sub only push and pop the font: a link becomes plain text and
        /// sup/sub change nothing, whereas Aspose.Words inserts a hyperlink field and superscript
        /// or subscript text.
        /// </summary>
        private static readonly string[] Inline = { "b", "strong", "i", "em", "u", "s", "strike", "del", "font", "span", "a", "sup", "sub" };
        private static readonly double[] HtmlSizes = { 7.5, 10, 12, 13.5, 18, 24, 36 };

        private readonly DocumentBuilder _b;
        private Paragraph _start;
        private readonly Stack<string> _open = new Stack<string>();
        private readonly Stack<string> _lists = new Stack<string>();
        private readonly Stack<int> _listNumbers = new Stack<int>();
        private int _tableDepth;
        private bool _rowOpen;
        private bool _space = true;

        public HtmlReader(DocumentBuilder builder) { _b = builder; }

        public void Read(string html)
        {
            _start = _b.CurrentParagraph;
            foreach (Match m in Token.Matches(html ?? ""))
            {
                if (m.Value.StartsWith("<!--") || m.Groups[1].Success) continue;
                if (m.Groups[3].Success)
                {
                    string tag = m.Groups[3].Value.ToLowerInvariant();
                    if (m.Groups[2].Value == "/") Close(tag);
                    else Open(tag, Attributes(m.Groups[4].Value));
                }
                else Text(WebUtility.HtmlDecode(m.Value));
            }
            while (_open.Count > 0) Close(_open.Peek());
        }

        private static Dictionary<string, string> Attributes(string text)
        {
            var d = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match m in Attr.Matches(text))
                d[m.Groups[1].Value] = WebUtility.HtmlDecode(m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Success ? m.Groups[3].Value : m.Groups[4].Value);
            string style;
            if (d.TryGetValue("style", out style))
                foreach (string decl in style.Split(';'))
                {
                    int c = decl.IndexOf(':');
                    if (c > 0) d["css:" + decl.Substring(0, c).Trim().ToLowerInvariant()] = decl.Substring(c + 1).Trim();
                }
            return d;
        }

        private bool HasContent(Paragraph p) { return p.Kids.Any(k => !(k is BookmarkStart) && !(k is BookmarkEnd)); }

        private void Text(string text)
        {
            text = Regex.Replace(text, @"\s+", " ");
            if (_space) text = text.TrimStart();
            if (text.Length == 0) return;
            _b.Write(text);
            _space = text.EndsWith(" ");
        }

        private void NewParagraph()
        {
            if (HasContent(_b.CurrentParagraph)) _b.InsertParagraph();
            _space = true;
        }

        private void Open(string tag, Dictionary<string, string> a)
        {
            switch (tag)
            {
                case "br": _b.Write("\v"); _space = true; return;
                case "img": Image(a); return;
                case "table":
                    _tableDepth++;
                    if (_tableDepth > 1) return;
                    if (HasContent(_b.CurrentParagraph) || _b.CurrentParagraph == _start) _b.InsertParagraph();
                    _b.StartTable();
                    _open.Push(tag);
                    return;
                case "tr":
                    // Inside a nested table each row becomes a line break and each cell a tab in
                    // the outer cell's text, unlike Aspose.Words, which builds a real nested
                    // table.
                    if (_tableDepth > 1) { _b.Write("\v"); return; }
                    if (_rowOpen) { _b.EndRow(); _rowOpen = false; }
                    return;
                case "td":
                case "th":
                    if (_tableDepth > 1) { _b.Write("\t"); return; }
                    if (_tableDepth == 0) return;
                    _b.InsertCell();
                    _rowOpen = true;
                    _space = true;
                    _b.ParagraphFormat.Alignment = Align(a) ?? ParagraphAlignment.Left;
                    _b.PushFont();
                    _open.Push(tag);
                    if (tag == "th") _b.Font.Bold = true;
                    Format(tag, a);
                    return;
                case "ul":
                case "ol":
                    NewParagraph();
                    _lists.Push(tag);
                    _listNumbers.Push(0);
                    _b.ParagraphFormat.LeftIndent += 18;
                    _open.Push(tag);
                    return;
            }
            if (Blocks.Contains(tag))
            {
                NewParagraph();
                _b.PushFont();
                _open.Push(tag);
                ParagraphAlignment? align = Align(a);
                if (align.HasValue) _b.ParagraphFormat.Alignment = align.Value;
                else if (tag == "center") _b.ParagraphFormat.Alignment = ParagraphAlignment.Center;
                if (tag.Length == 2 && tag[0] == 'h') _b.ParagraphFormat.StyleName = "Heading " + tag[1];
                if (tag == "li" && _lists.Count > 0)
                {
                    int n = _listNumbers.Pop() + 1;
                    _listNumbers.Push(n);
                    // In this stub the number or bullet is written as plain text, and the list
                    // gets an 18-point indent. Aspose.Words applies Word list formatting instead.
                    _b.Write(_lists.Peek() == "ol" ? n + ". " : "\u2022 ");
                }
                Format(tag, a);
            }
            else if (Inline.Contains(tag))
            {
                _b.PushFont();
                _open.Push(tag);
                Format(tag, a);
            }
        }

        private void Close(string tag)
        {
            if (tag == "table" && _tableDepth > 1) { _tableDepth--; return; }
            if (_tableDepth > 1 && (tag == "td" || tag == "th" || tag == "tr")) return;
            if (!_open.Contains(tag)) return;
            string top;
            do
            {
                top = _open.Pop();
                switch (top)
                {
                    case "table":
                        if (_rowOpen) { _b.EndRow(); _rowOpen = false; }
                        _b.EndTable();
                        _tableDepth--;
                        _space = true;
                        break;
                    case "ul":
                    case "ol":
                        NewParagraph();
                        _lists.Pop(); _listNumbers.Pop();
                        _b.ParagraphFormat.LeftIndent = Math.Max(0, _b.ParagraphFormat.LeftIndent - 18);
                        break;
                    default:
                        _b.PopFont();
                        if (Blocks.Contains(top))
                        {
                            NewParagraph();
                            _b.ParagraphFormat.StyleName = "Normal";
                            _b.ParagraphFormat.Alignment = ParagraphAlignment.Left;
                        }
                        break;
                }
            } while (top != tag);
        }

        private static ParagraphAlignment? Align(Dictionary<string, string> a)
        {
            string v;
            if (!a.TryGetValue("css:text-align", out v) && !a.TryGetValue("align", out v)) return null;
            switch (v.Trim().ToLowerInvariant())
            {
                case "center": return ParagraphAlignment.Center;
                case "right": return ParagraphAlignment.Right;
                case "justify": return ParagraphAlignment.Justify;
                default: return ParagraphAlignment.Left;
            }
        }

        private void Format(string tag, Dictionary<string, string> a)
        {
            Font f = _b.Font;
            switch (tag)
            {
                case "b": case "strong": f.Bold = true; break;
                case "i": case "em": f.Italic = true; break;
                case "u": f.Underline = Underline.Single; break;
                case "s": case "strike": case "del": f.StrikeThrough = true; break;
            }
            string v;
            if (a.TryGetValue("face", out v) || a.TryGetValue("css:font-family", out v))
                f.Name = v.Split(',')[0].Trim().Trim('\'', '"');
            if (a.TryGetValue("size", out v))
            {
                int n;
                if (int.TryParse(v.TrimStart('+'), out n)) { if (v.StartsWith("+")) n += 3; f.Size = HtmlSizes[Math.Max(1, Math.Min(7, n)) - 1]; }
            }
            if (a.TryGetValue("css:font-size", out v))
            {
                Match m = Regex.Match(v, @"([\d.]+)\s*(pt|px)?");
                double size;
                if (m.Success && double.TryParse(m.Groups[1].Value, NumberStyles.Float, CultureInfo.InvariantCulture, out size))
                    f.Size = m.Groups[2].Value == "px" ? size * 0.75 : size;
            }
            if (a.TryGetValue("color", out v) || a.TryGetValue("css:color", out v))
            {
                try { f.Color = ColorTranslator.FromHtml(v.Trim()); } catch (Exception) { }
            }
            if (a.TryGetValue("css:font-weight", out v)) f.Bold = v.Contains("bold") || v.StartsWith("7") || v.StartsWith("8") || v.StartsWith("9");
            if (a.TryGetValue("css:font-style", out v)) f.Italic = v.Contains("italic");
            if (a.TryGetValue("css:text-decoration", out v))
            {
                if (v.Contains("underline")) f.Underline = Underline.Single;
                if (v.Contains("line-through")) f.StrikeThrough = true;
            }
        }

        private void Image(Dictionary<string, string> a)
        {
            string src;
            if (!a.TryGetValue("src", out src)) return;
            string path = src;
            if (path.StartsWith("file:", StringComparison.OrdinalIgnoreCase))
            {
                path = Uri.UnescapeDataString(path.Substring(5).TrimStart('/'));
                if (!(path.Length > 1 && path[1] == ':')) path = "/" + path;
            }
            // Only a local file that exists is inserted; any other source, such as a web address
            // or data URI, is skipped without error, while Aspose.Words also loads those.
            if (!File.Exists(path)) return;
            try
            {
                var shape = _b.InsertImage(path);
                string w, h; double d;
                if (a.TryGetValue("width", out w) && double.TryParse(w, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) shape.Width = d * 0.75;
                if (a.TryGetValue("height", out h) && double.TryParse(h, NumberStyles.Float, CultureInfo.InvariantCulture, out d)) shape.Height = d * 0.75;
                _space = false;
            }
            catch (Exception) { }
        }
    }
}
