// Stand-in for Aspose.Words' RTF writer (also used for .doc, which Word opens as RTF): sections with
// page setup and headers/footers, styles (\s0 Normal, \s1-\s9 Heading 1-9), paragraphs, runs with
// their resolved font, bookmarks, fields, tables (\irowN marks each row's place) and PNG pictures.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using Aspose.Words.Drawing;
using Aspose.Words.Fields;

namespace Aspose.Words
{
    internal class RtfWriter
    {
        private readonly List<string> _fonts = new List<string> { "Times New Roman" };
        private readonly List<Color> _colors = new List<Color>();
        private readonly StringBuilder _out = new StringBuilder();
        private readonly Document _doc;

        private RtfWriter(Document doc) { _doc = doc; }

        public static string Write(Document doc) { return new RtfWriter(doc).Build(); }

        private static int Tw(double points) { return (int)Math.Round(points * 20); }

        private string Build()
        {
            var sections = _doc.Sections.ToList();
            for (int i = 0; i < sections.Count; i++)
            {
                Section s = sections[i];
                PageSetup ps = s.PageSetup;
                _out.Append(@"\sectd").Append(i == 0 ? "" : @"\sbkpage")
                    .Append(@"\pgwsxn").Append(Tw(ps.PageWidth)).Append(@"\pghsxn").Append(Tw(ps.PageHeight))
                    .Append(ps.Orientation == Orientation.Landscape ? @"\lndscpsxn" : "")
                    .Append(@"\marglsxn").Append(Tw(ps.LeftMargin)).Append(@"\margrsxn").Append(Tw(ps.RightMargin))
                    .Append(@"\margtsxn").Append(Tw(ps.TopMargin)).Append(@"\margbsxn").Append(Tw(ps.BottomMargin))
                    .Append(@"\headery").Append(Tw(ps.HeaderDistance)).Append(@"\footery").Append(Tw(ps.FooterDistance))
                    .Append(ps.RestartPageNumbering ? @"\pgnrestart\pgnstarts" + ps.PageStartingNumber : "").Append("\r\n");
                foreach (HeaderFooter hf in s.HeadersFooters)
                {
                    string word = new[] { "headerl", "header", "footerl", "footer", "headerf", "footerf" }[(int)hf.HeaderFooterType];
                    _out.Append(@"{\" + word + " ");
                    Story(hf, ps);
                    _out.Append("}\r\n");
                }
                Story(s.Body, ps);
                if (i < sections.Count - 1) _out.Append("\\sect\r\n");
            }

            var head = new StringBuilder(@"{\rtf1\ansi\ansicpg1252\deff0\uc1").Append("\r\n{\\fonttbl");
            // The stylesheet's fonts are added to the table before it is written.
            var styles = new StringBuilder(@"{\stylesheet");
            foreach (Style st in _doc.Styles)
                styles.Append(@"{\s").Append(_doc.Styles.IndexOf(st)).Append(CharProps(st.Font)).Append(' ')
                      .Append(Escape(st.Name.StartsWith("Heading ") ? st.Name.ToLowerInvariant() : st.Name)).Append(";}");
            styles.Append("}\r\n");
            for (int i = 0; i < _fonts.Count; i++) head.Append(@"{\f").Append(i).Append(@"\fnil ").Append(Escape(_fonts[i])).Append(";}");
            head.Append("}\r\n{\\colortbl;");
            foreach (Color c in _colors) head.Append(@"\red").Append(c.R).Append(@"\green").Append(c.G).Append(@"\blue").Append(c.B).Append(';');
            head.Append("}\r\n").Append(styles);
            PageSetup first = _doc.FirstSection.PageSetup;
            head.Append(@"\paperw").Append(Tw(first.PageWidth)).Append(@"\paperh").Append(Tw(first.PageHeight))
                .Append(@"\margl").Append(Tw(first.LeftMargin)).Append(@"\margr").Append(Tw(first.RightMargin))
                .Append(@"\margt").Append(Tw(first.TopMargin)).Append(@"\margb").Append(Tw(first.BottomMargin)).Append("\r\n");
            return head.Append(_out).Append("}").ToString();
        }

        private string CharProps(Font f)
        {
            var sb = new StringBuilder();
            int fi = _fonts.IndexOf(f.Name);
            if (fi < 0) { _fonts.Add(f.Name); fi = _fonts.Count - 1; }
            sb.Append(@"\f").Append(fi).Append(@"\fs").Append((int)Math.Round(f.Size * 2));
            if (f.Bold) sb.Append(@"\b");
            if (f.Italic) sb.Append(@"\i");
            if (f.Underline != Underline.None) sb.Append(@"\ul");
            if (f.StrikeThrough) sb.Append(@"\strike");
            if (!f.Color.IsEmpty)
            {
                Color c = Color.FromArgb(f.Color.R, f.Color.G, f.Color.B);
                int ci = _colors.IndexOf(c);
                if (ci < 0) { _colors.Add(c); ci = _colors.Count - 1; }
                sb.Append(@"\cf").Append(ci + 1);
            }
            return sb.ToString();
        }

        private static string Escape(string text)
        {
            var sb = new StringBuilder();
            foreach (char ch in text)
            {
                switch (ch)
                {
                    case '\\': sb.Append(@"\\"); break;
                    case '{': sb.Append(@"\{"); break;
                    case '}': sb.Append(@"\}"); break;
                    case '\v': case '\n': sb.Append(@"\line "); break;
                    case '\f': sb.Append(@"\page "); break;
                    case '\t': sb.Append(@"\tab "); break;
                    case '\r': break;
                    default:
                        if (ch > 127) sb.Append(@"\u").Append((short)ch).Append('?');
                        else sb.Append(ch);
                        break;
                }
            }
            return sb.ToString();
        }

        private void Story(CompositeNode story, PageSetup ps)
        {
            foreach (Node n in story)
            {
                if (n is Paragraph) Paragraph((Paragraph)n, "\\par");
                else if (n is Table && ((Table)n).FirstRow != null) Table((Table)n, ps);
            }
        }

        private void Paragraph(Paragraph p, string end)
        {
            ParagraphFormat pf = p.ParagraphFormat;
            _out.Append(@"\pard\plain\s").Append(Math.Max(0, _doc.Styles.IndexOf(pf.Style)))
                .Append(new[] { @"\ql", @"\qc", @"\qr", @"\qj" }[(int)pf.Alignment]);
            if (pf.LeftIndent != 0) _out.Append(@"\li").Append(Tw(pf.LeftIndent));
            if (pf.SpaceBefore != 0) _out.Append(@"\sb").Append(Tw(pf.SpaceBefore));
            _out.Append(@"\sa").Append(Tw(pf.SpaceAfter));
            if (pf.SpaceAfterAuto) _out.Append(@"\saauto1");
            if (p.IsInCell) _out.Append(@"\intbl");
            _out.Append(CharProps(pf.Style.Font)).Append(' ');
            foreach (Node n in p)
            {
                var run = n as Run;
                if (run != null) _out.Append('{').Append(CharProps(run.Font)).Append(' ').Append(Escape(run.Text)).Append('}');
                else if (n is BookmarkStart) _out.Append(@"{\*\bkmkstart ").Append(Escape(((BookmarkStart)n).Name)).Append('}');
                else if (n is BookmarkEnd) _out.Append(@"{\*\bkmkend ").Append(Escape(((BookmarkEnd)n).Name)).Append('}');
                else if (n is Field)
                {
                    var f = (Field)n;
                    _out.Append(@"{\field{\*\fldinst {").Append(Escape(" " + f.FieldCode + " ")).Append(@"}}{\fldrslt {")
                        .Append(Escape(f.Result)).Append("}}}");
                }
                else if (n is Shape)
                {
                    var sh = (Shape)n;
                    _out.Append(@"{\pict\pngblip\picw").Append(sh.PixelWidth).Append(@"\pich").Append(sh.PixelHeight)
                        .Append(@"\picwgoal").Append(Tw(sh.Width)).Append(@"\pichgoal").Append(Tw(sh.Height)).Append("\r\n");
                    foreach (byte b in sh.ImageBytes) _out.Append(b.ToString("x2"));
                    _out.Append('}');
                }
            }
            _out.Append(end).Append("\r\n");
        }

        private void Table(Table t, PageSetup ps)
        {
            var rows = t.Rows.ToList();
            for (int r = 0; r < rows.Count; r++)
            {
                Row row = rows[r];
                var cells = row.Cells.ToList();
                double indent = row.RowFormat.LeftIndent;
                double free = ps.PageWidth - ps.LeftMargin - ps.RightMargin - indent - cells.Sum(c => c.CellFormat.Width);
                int autoCells = cells.Count(c => c.CellFormat.Width <= 0);
                double share = autoCells == 0 ? 0 : Math.Max(36, free / autoCells);
                _out.Append(@"\trowd\irow").Append(r).Append(r == rows.Count - 1 ? @"\lastrow" : "")
                    .Append(@"\trgaph108\trleft").Append(Tw(indent)).Append(row.RowFormat.AllowAutoFit ? @"\trautofit1" : "");
                double edge = indent;
                foreach (Cell c in cells)
                {
                    edge += c.CellFormat.Width > 0 ? c.CellFormat.Width : share;
                    _out.Append(@"\clbrdrt\brdrs\brdrw10\clbrdrl\brdrs\brdrw10\clbrdrb\brdrs\brdrw10\clbrdrr\brdrs\brdrw10\cellx").Append(Tw(edge));
                }
                _out.Append("\r\n");
                foreach (Cell c in cells)
                {
                    var paras = c.Kids.ToList();
                    if (paras.Count == 0) _out.Append(@"\pard\intbl\cell").Append("\r\n");
                    for (int i = 0; i < paras.Count; i++)
                    {
                        string end = i == paras.Count - 1 ? @"\cell" : @"\par";
                        var para = paras[i] as Paragraph;
                        if (para != null) Paragraph(para, end);
                        else _out.Append(@"\pard\intbl ").Append(Escape(paras[i].GetText())).Append(end).Append("\r\n");
                    }
                }
                _out.Append("\\row\r\n");
            }
        }
    }
}
