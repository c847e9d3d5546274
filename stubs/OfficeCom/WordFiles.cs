// Stand-in for Word.Application: reading and changing the two formats it opens. RtfFile works on RTF
// as the Aspose.Words stand-in writes it (one paragraph a line, \sN styles, \trowd\irowN rows, fields as
// {\field{\*\fldinst {..}}{\fldrslt {..}}}); DocxFile on the main part of a .docx through
// DocumentFormat.OpenXml and LINQ to XML.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using DocumentFormat.OpenXml.Packaging;

namespace OfficeCom
{
    internal class RtfFile : IWordFile
    {
        /// <summary>
        /// This stub sees only fields in exactly this group shape, with no nested groups in the
        /// code or the result. Word reads any valid RTF field.
        /// </summary>
        private static readonly Regex FieldRx = new Regex(@"\{\\field\{\\\*\\fldinst \{(?<code>(?:[^{}\\]|\\.)*)\}\}\{\\fldrslt \{(?<res>(?:[^{}\\]|\\.)*)\}\}\}");
        private static readonly Regex SectRx = new Regex(@"\\sect(?![a-z])");
        private static readonly Regex TableRx = new Regex(@"\\trowd\\irow0(?!\d)");
        /// <summary>
        /// This stub takes style number N to be heading level N. Word looks the number up in the
        /// document's style sheet, where any index can name any style.
        /// </summary>
        private static readonly Regex HeadingRx = new Regex(@"^\\pard\\plain\\s([1-9])(?!\d)(?!.*\\intbl)(.*)\\par\r?$", RegexOptions.Multiline);
        private static readonly Regex BookmarkRx = new Regex(@"\{\\\*\\bkmkstart ((?:[^{}\\]|\\.)*)\}");
        private readonly string _path;
        private string _rtf;

        public RtfFile(string path) { _path = path; _rtf = File.ReadAllText(path, Encoding.ASCII); }

        private int SectionAt(int pos) { return SectRx.Matches(_rtf.Substring(0, pos)).Count; }
        public int SectionCount { get { return SectRx.Matches(_rtf).Count + 1; } }

        private static string Unescape(string rtf)
        {
            string s = Regex.Replace(rtf, @"\{\\\*[^{}]*\}", "");
            s = Regex.Replace(s, @"\\u(-?\d+)\??", m => ((char)(short)int.Parse(m.Groups[1].Value)).ToString());
            s = Regex.Replace(s, @"\\([\\{}])|\\[a-z]+-?\d* ?|[{}]", m => m.Groups[1].Value);
            return s;
        }

        private static string Escape(string text)
        {
            var sb = new StringBuilder();
            foreach (char ch in text)
            {
                if (ch == '\\' || ch == '{' || ch == '}') sb.Append('\\').Append(ch);
                else if (ch > 127) sb.Append(@"\u").Append((short)ch).Append('?');
                else sb.Append(ch);
            }
            return sb.ToString();
        }

        /// <summary>The spans of the header and footer groups, which are not part of the main text.</summary>
        private List<KeyValuePair<int, int>> HeaderFooterSpans()
        {
            var spans = new List<KeyValuePair<int, int>>();
            foreach (Match m in Regex.Matches(_rtf, @"\{\\(header|footer)[lrf]? "))
            {
                int depth = 0, i = m.Index;
                for (; i < _rtf.Length; i++)
                {
                    if (_rtf[i] == '\\') i++;
                    else if (_rtf[i] == '{') depth++;
                    else if (_rtf[i] == '}' && --depth == 0) break;
                }
                spans.Add(new KeyValuePair<int, int>(m.Index, i));
            }
            return spans;
        }

        /// <summary>The fields of the main text (as Word's Document.Fields), numbered by their place among all fields.</summary>
        public List<FieldInfo> Fields()
        {
            var spans = HeaderFooterSpans();
            return FieldRx.Matches(_rtf).Cast<Match>().Select((m, i) => new { m, i })
                .Where(x => !spans.Any(s => x.m.Index > s.Key && x.m.Index < s.Value))
                .Select(x => new FieldInfo { Section = SectionAt(x.m.Index), Code = Unescape(x.m.Groups["code"].Value), Key = x.i })
                .ToList();
        }

        public List<KeyValuePair<int, string>> Headings()
        {
            return HeadingRx.Matches(_rtf).Cast<Match>()
                .Select(m => new KeyValuePair<int, string>(int.Parse(m.Groups[1].Value), Unescape(m.Groups[2].Value.Substring(m.Groups[2].Value.IndexOf(' ') + 1)).Trim()))
                .Where(h => h.Value.Length > 0).ToList();
        }

        public Dictionary<string, List<object>> Bookmarks()
        {
            var result = new Dictionary<string, List<object>>();
            foreach (Match m in BookmarkRx.Matches(_rtf))
            {
                string name = Unescape(m.Groups[1].Value);
                int end = _rtf.IndexOf(@"{\*\bkmkend " + m.Groups[1].Value + "}", m.Index, StringComparison.Ordinal);
                if (end < 0) end = m.Index;
                result[name] = TableRx.Matches(_rtf).Cast<Match>().Select((t, i) => new { t, i })
                    .Where(x => x.t.Index > m.Index && x.t.Index < end).Select(x => (object)x.i).ToList();
            }
            return result;
        }

        public void SetFieldResult(FieldInfo field, List<KeyValuePair<int, string>> entries)
        {
            Match m = FieldRx.Matches(_rtf)[(int)field.Key];
            // In this stub the TOC result is one paragraph of lines joined by \line, with one tab
            // for each level below 1. Word writes one paragraph for each entry, in its TOC 1 to
            // TOC 9 styles.
            string res = string.Join(@"\line ", entries.Select(e => string.Concat(Enumerable.Repeat(@"\tab ", e.Key - 1)) + Escape(e.Value)));
            Group g = m.Groups["res"];
            _rtf = _rtf.Substring(0, g.Index) + res + _rtf.Substring(g.Index + g.Length);
        }

        public void AutoFormat(object table, TableLook look)
        {
            // The colours go into the colour table first, so the table's place found below stays right.
            var colors = new Dictionary<string, int>();
            foreach (string fill in new[] { look.FillFor(0, 0), look.FillFor(2, 0), look.FillFor(1, 1) })
                if (fill != null) ColorIndex(fill, colors);
            int start = TableRx.Matches(_rtf)[(int)table].Index;
            int last = _rtf.IndexOf(@"\lastrow", start, StringComparison.Ordinal);
            int end = _rtf.IndexOf(@"\row", last + 8, StringComparison.Ordinal);
            string span = _rtf.Substring(start, end - start);
            int row = -1;
            span = Regex.Replace(span, @"\\trowd\\irow(\d+)|((?:\\clbrdr[tlbr]\\brdr\w+\\brdrw\d+|\\clcbpat\d+)*)\\cellx", m =>
            {
                if (m.Groups[1].Success) { row = int.Parse(m.Groups[1].Value); colors["col"] = 0; return m.Value; }
                int col = colors["col"]++;
                string fill = look.FillFor(row, col);
                var sb = new StringBuilder();
                if (look.Borders) sb.Append(@"\clbrdrt\brdrs\brdrw10\clbrdrl\brdrs\brdrw10\clbrdrb\brdrs\brdrw10\clbrdrr\brdrs\brdrw10");
                if (fill != null) sb.Append(@"\clcbpat").Append(ColorIndex(fill, colors));
                return sb.Append(@"\cellx").ToString();
            });
            _rtf = _rtf.Substring(0, start) + span + _rtf.Substring(end);
        }

        /// <summary>The colour's index in the colour table, adding it at the end when missing.</summary>
        private int ColorIndex(string hex, Dictionary<string, int> cache)
        {
            int known;
            if (cache.TryGetValue(hex, out known)) return known;
            int at = _rtf.IndexOf(@"{\colortbl", StringComparison.Ordinal);
            int close = _rtf.IndexOf('}', at);
            string entry = string.Format(@"\red{0}\green{1}\blue{2};", Convert.ToInt32(hex.Substring(0, 2), 16), Convert.ToInt32(hex.Substring(2, 2), 16), Convert.ToInt32(hex.Substring(4, 2), 16));
            string table = _rtf.Substring(at, close - at);
            int index = table.Split(';').Length - 1;
            int found = table.IndexOf(entry, StringComparison.Ordinal);
            if (found >= 0) index = table.Substring(0, found).Split(';').Length - 1;
            else _rtf = _rtf.Insert(close, entry);
            cache[hex] = index;
            return index;
        }

        public void Save() { File.WriteAllText(_path, _rtf, Encoding.ASCII); }
    }

    internal class DocxFile : IWordFile
    {
        private static readonly XNamespace W = "http://schemas.openxmlformats.org/wordprocessingml/2006/main";
        private readonly string _path;
        private readonly XDocument _xml;

        public DocxFile(string path)
        {
            _path = path;
            using (var pkg = WordprocessingDocument.Open(path, false))
            using (var s = pkg.MainDocumentPart.GetStream()) _xml = XDocument.Load(s);
        }

        private XElement Body { get { return _xml.Root.Element(W + "body"); } }
        private List<XElement> Ordered { get { return Body.Descendants().ToList(); } }
        private static string Text(XElement e) { return string.Concat(e.Descendants(W + "t").Select(t => t.Value)); }

        public int SectionCount { get { return Body.Descendants(W + "pPr").Count(p => p.Element(W + "sectPr") != null) + 1; } }

        public List<FieldInfo> Fields()
        {
            var list = new List<FieldInfo>();
            int section = 0;
            foreach (XElement p in Body.Descendants(W + "p"))
            {
                // This stub finds only complex fields built from fldChar runs. Simple fields
                // (w:fldSimple) are left out, though Word's Fields collection also lists them.
                foreach (XElement begin in p.Descendants(W + "fldChar").Where(f => (string)f.Attribute(W + "fldCharType") == "begin"))
                {
                    var code = new StringBuilder();
                    foreach (XElement r in begin.Parent.ElementsAfterSelf(W + "r"))
                    {
                        if (r.Element(W + "fldChar") != null) break;
                        code.Append(string.Concat(r.Elements(W + "instrText").Select(t => t.Value)));
                    }
                    list.Add(new FieldInfo { Section = section, Code = code.ToString(), Key = begin });
                }
                XElement ppr = p.Element(W + "pPr");
                if (ppr != null && ppr.Element(W + "sectPr") != null) section++;
            }
            return list;
        }

        public List<KeyValuePair<int, string>> Headings()
        {
            return Body.Descendants(W + "p")
                .Select(p => new { p, style = (string)p.Elements(W + "pPr").Elements(W + "pStyle").Attributes(W + "val").FirstOrDefault() ?? "" })
                .Where(x => Regex.IsMatch(x.style, "^Heading[1-9]$"))
                .Select(x => new KeyValuePair<int, string>(x.style[7] - '0', Text(x.p).Trim()))
                .Where(h => h.Value.Length > 0).ToList();
        }

        public Dictionary<string, List<object>> Bookmarks()
        {
            var result = new Dictionary<string, List<object>>();
            List<XElement> ordered = Ordered;
            foreach (XElement start in Body.Descendants(W + "bookmarkStart"))
            {
                string id = (string)start.Attribute(W + "id");
                XElement end = Body.Descendants(W + "bookmarkEnd").FirstOrDefault(e => (string)e.Attribute(W + "id") == id);
                int from = ordered.IndexOf(start), to = end == null ? from : ordered.IndexOf(end);
                result[(string)start.Attribute(W + "name")] = Body.Descendants(W + "tbl")
                    .Where(t => ordered.IndexOf(t) > from && ordered.IndexOf(t) < to).Cast<object>().ToList();
            }
            return result;
        }

        public void SetFieldResult(FieldInfo field, List<KeyValuePair<int, string>> entries)
        {
            XElement beginRun = ((XElement)field.Key).Parent;
            var after = beginRun.ElementsAfterSelf(W + "r").ToList();
            XElement separate = after.FirstOrDefault(r => (string)r.Elements(W + "fldChar").Attributes(W + "fldCharType").FirstOrDefault() == "separate");
            XElement end = after.FirstOrDefault(r => (string)r.Elements(W + "fldChar").Attributes(W + "fldCharType").FirstOrDefault() == "end");
            // This stub leaves a field unchanged when its separate or end mark lies in another
            // paragraph. Word updates fields that span paragraphs, as the TOC results it writes
            // itself do.
            if (separate == null || end == null) return;
            foreach (XElement old in separate.ElementsAfterSelf().TakeWhile(e => e != end).ToList()) old.Remove();
            var runs = new List<XElement>();
            for (int i = 0; i < entries.Count; i++)
            {
                var r = new XElement(W + "r");
                if (i > 0) r.Add(new XElement(W + "br"));
                for (int t = 1; t < entries[i].Key; t++) r.Add(new XElement(W + "tab"));
                r.Add(new XElement(W + "t", new XAttribute(XNamespace.Xml + "space", "preserve"), entries[i].Value));
                runs.Add(r);
            }
            separate.AddAfterSelf(runs);
        }

        public void AutoFormat(object table, TableLook look)
        {
            var tbl = (XElement)table;
            XElement tblPr = tbl.Element(W + "tblPr");
            if (tblPr == null) tbl.AddFirst(tblPr = new XElement(W + "tblPr"));
            tblPr.Elements(W + "tblBorders").Remove();
            string val = look.Borders ? "single" : "nil";
            var borders = new XElement(W + "tblBorders", new[] { "top", "left", "bottom", "right", "insideH", "insideV" }
                .Select(side => new XElement(W + side, new XAttribute(W + "val", val), new XAttribute(W + "sz", 4))));
            // tblBorders follows tblW/jc/tblCellSpacing/tblInd and comes before shd/tblLayout.
            XElement before = tblPr.Elements().LastOrDefault(e => new[] { "tblStyle", "tblW", "jc", "tblCellSpacing", "tblInd" }.Contains(e.Name.LocalName));
            if (before != null) before.AddAfterSelf(borders); else tblPr.AddFirst(borders);
            var rows = tbl.Elements(W + "tr").ToList();
            for (int r = 0; r < rows.Count; r++)
            {
                var cells = rows[r].Elements(W + "tc").ToList();
                for (int c = 0; c < cells.Count; c++)
                {
                    XElement tcPr = cells[c].Element(W + "tcPr");
                    if (tcPr == null) cells[c].AddFirst(tcPr = new XElement(W + "tcPr"));
                    tcPr.Elements(W + "shd").Remove();
                    string fill = look.FillFor(r, c);
                    // shd comes after tcW, gridSpan, vMerge and tcBorders.
                    if (fill != null) tcPr.Add(new XElement(W + "shd", new XAttribute(W + "val", "clear"), new XAttribute(W + "color", "auto"), new XAttribute(W + "fill", fill)));
                }
            }
        }

        public void Save()
        {
            using (var pkg = WordprocessingDocument.Open(_path, true))
            using (var s = pkg.MainDocumentPart.GetStream(FileMode.Create)) _xml.Save(s, SaveOptions.DisableFormatting);
        }
    }
}
