// Stand-in for ComponentOne C1Preview exporters: PDF through PDFsharp (pages laid out with
// PDFsharp's own measuring; fonts from the machine's TrueType files), HTML and RTF written
// here from the render objects as flowing text.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text;
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;

namespace C1.C1Preview.Export
{
    public abstract class ExportProvider
    {
        public C1PrintDocument Document { get; set; }
        /// <summary>
        /// ShowOptions is never read here, so no options dialog is ever shown, unlike the
        /// ComponentOne exporters, which show their export options dialog first when it is true.
        /// </summary>
        public bool ShowOptions { get; set; }
        public event LongOperationEventHandler LongOperation;

        public void Export(string fileName)
        {
            using (var fs = File.Create(fileName)) Export(fs);
        }

        public void Export(Stream stream)
        {
            if (Document == null) throw new InvalidOperationException("No document to export.");
            Write(stream);
            stream.Flush();
        }

        protected abstract void Write(Stream stream);

        protected void Progress(double complete)
        {
            var h = LongOperation;
            if (h != null) h(this, new LongOperationEventArgs(complete));
        }

        internal static byte[] Png(Image img)
        {
            using (var ms = new MemoryStream())
            {
                img.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }
    }

    public class PdfExporter : ExportProvider
    {
        protected override void Write(Stream stream)
        {
            MachineFontResolver.Install();
            var pdf = new PdfDocument();
            var measure = new PdfMeasurer();
            var images = new Dictionary<Image, XImage>();
            var pages = Layout.Paginate(Document, measure, Progress);
            foreach (var p in pages)
            {
                var page = pdf.AddPage();
                page.Width = XUnit.FromPoint(p.Width);
                page.Height = XUnit.FromPoint(p.Height);
                using (var g = XGraphics.FromPdfPage(page))
                    foreach (var i in p.Items)
                    {
                        var color = XColor.FromArgb(i.Color.ToArgb());
                        switch (i.Kind)
                        {
                            case ItemKind.Fill: g.DrawRectangle(new XSolidBrush(color), i.X, i.Y, i.W, i.H); break;
                            case ItemKind.Line: g.DrawLine(new XPen(color, i.LineWidth), i.X, i.Y, i.X + i.W, i.Y + i.H); break;
                            case ItemKind.Text:
                                g.DrawString(i.Text, measure.Font(i.Font), new XSolidBrush(color), i.X, i.Y, XStringFormats.TopLeft);
                                break;
                            case ItemKind.Image:
                                XImage xi;
                                if (!images.TryGetValue(i.Image, out xi))
                                    images[i.Image] = xi = XImage.FromStream(new MemoryStream(Png(i.Image)));
                                g.DrawImage(xi, i.X, i.Y, i.W, i.H);
                                break;
                        }
                    }
            }
            // PDFsharp's zlib streams lack their Adler-32 trailer: saved, read back and given it.
            var saved = new MemoryStream();
            pdf.Save(saved, false);
            pdf = PdfReader.Open(saved, PdfDocumentOpenMode.Modify);
            foreach (var d in pdf.Internals.GetAllObjects().OfType<PdfDictionary>())
                if (d.Stream != null && d.Elements.GetName("/Filter") == "/FlateDecode")
                    d.Stream.Value = d.Stream.Value.Concat(Adler32(d.Stream.UnfilteredValue)).ToArray();
            pdf.Save(stream, false);
            Progress(1);
        }

        private static byte[] Adler32(byte[] data)
        {
            uint a = 1, b = 0;
            foreach (var x in data) { a = (a + x) % 65521; b = (b + a) % 65521; }
            return new[] { (byte)(b >> 8), (byte)b, (byte)(a >> 8), (byte)a };
        }
    }

    internal sealed class PdfMeasurer : IMeasurer
    {
        private readonly XGraphics _g = XGraphics.CreateMeasureContext(new XSize(2000, 2000), XGraphicsUnit.Point, XPageDirection.Downwards);
        private readonly Dictionary<string, XFont> _fonts = new Dictionary<string, XFont>();

        internal XFont Font(FontSpec f)
        {
            XFont font;
            if (!_fonts.TryGetValue(f.Key, out font))
            {
                var style = (f.Bold ? XFontStyleEx.Bold : 0) | (f.Italic ? XFontStyleEx.Italic : 0)
                    | (f.Underline ? XFontStyleEx.Underline : 0) | (f.Strikeout ? XFontStyleEx.Strikeout : 0);
                _fonts[f.Key] = font = new XFont(f.Name, f.Size > 0 ? f.Size : 10, style);
            }
            return font;
        }

        public double Width(string text, FontSpec font)
        {
            return string.IsNullOrEmpty(text) ? 0 : _g.MeasureString(text, Font(font)).Width;
        }

        public double LineHeight(FontSpec font) { return Font(font).GetHeight(); }
    }

    /// <summary>
    /// Finds faces among the machine's .ttf files (Windows font folder, /usr/share/fonts, ...)
    /// by the family name inside each file; a family not there falls back to a like one.
    /// </summary>
    internal sealed class MachineFontResolver : IFontResolver
    {
        private readonly Dictionary<string, List<Tuple<string, bool, bool>>> _families =
            new Dictionary<string, List<Tuple<string, bool, bool>>>(StringComparer.OrdinalIgnoreCase);

        internal static void Install()
        {
            lock (typeof(MachineFontResolver))
                if (GlobalFontSettings.FontResolver == null) GlobalFontSettings.FontResolver = new MachineFontResolver();
        }

        private MachineFontResolver()
        {
            var dirs = new[] { Environment.GetFolderPath(Environment.SpecialFolder.Fonts), "/usr/share/fonts",
                "/usr/local/share/fonts", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".fonts") };
            foreach (var dir in dirs.Where(d => !string.IsNullOrEmpty(d) && Directory.Exists(d)))
                foreach (var file in Directory.EnumerateFiles(dir, "*.*", SearchOption.AllDirectories)
                    .Where(f => f.EndsWith(".ttf", StringComparison.OrdinalIgnoreCase)))
                {
                    string family, sub;
                    try { if (!ReadNames(file, out family, out sub)) continue; }
                    catch (Exception) { continue; }
                    sub = sub.ToLowerInvariant();
                    List<Tuple<string, bool, bool>> faces;
                    if (!_families.TryGetValue(family, out faces)) _families[family] = faces = new List<Tuple<string, bool, bool>>();
                    faces.Add(Tuple.Create(file, sub.Contains("bold"), sub.Contains("italic") || sub.Contains("oblique")));
                }
        }

        /// <summary>Family (name 1) and subfamily (name 2) from the file's 'name' table.</summary>
        private static bool ReadNames(string file, out string family, out string sub)
        {
            family = sub = null;
            using (var r = new BinaryReader(File.OpenRead(file)))
            {
                Func<int> u16 = () => (r.ReadByte() << 8) | r.ReadByte();
                Func<long> u32 = () => ((long)u16() << 16) | (uint)u16();
                r.BaseStream.Position = 4;
                int tables = u16();
                long nameAt = -1;
                for (int i = 0; i < tables; i++)
                {
                    r.BaseStream.Position = 12 + 16 * i;
                    string tag = Encoding.ASCII.GetString(r.ReadBytes(4));
                    u32();
                    long offset = u32();
                    if (tag == "name") nameAt = offset;
                }
                if (nameAt < 0) return false;
                r.BaseStream.Position = nameAt + 2;
                int count = u16(), strings = u16();
                for (int i = 0; i < count; i++)
                {
                    r.BaseStream.Position = nameAt + 6 + 12 * i;
                    int platform = u16(), encoding = u16(); u16();
                    int id = u16(), length = u16(), offset = u16();
                    if ((id != 1 && id != 2) || (platform != 3 && platform != 1)) continue;
                    r.BaseStream.Position = nameAt + strings + offset;
                    var bytes = r.ReadBytes(length);
                    string text = platform == 3 ? Encoding.BigEndianUnicode.GetString(bytes) : Encoding.ASCII.GetString(bytes);
                    if (id == 1 && (family == null || platform == 3)) family = text;
                    if (id == 2 && (sub == null || platform == 3)) sub = text;
                }
            }
            return family != null && sub != null;
        }

        public FontResolverInfo ResolveTypeface(string familyName, bool bold, bool italic)
        {
            string n = (familyName ?? "").ToLowerInvariant();
            string[] like = n.Contains("courier") || n.Contains("mono") || n.Contains("consol")
                ? new[] { "Courier New", "Liberation Mono", "DejaVu Sans Mono", "Noto Mono" }
                : n.Contains("times") || n.Contains("georgia") || n.Contains("garamond") || n.Contains("serif") && !n.Contains("sans")
                ? new[] { "Times New Roman", "Liberation Serif", "DejaVu Serif" }
                : new[] { "Arial", "Liberation Sans", "DejaVu Sans", "Verdana", "Tahoma" };
            List<Tuple<string, bool, bool>> faces = null;
            foreach (var name in new[] { familyName }.Concat(like))
                if (name != null && _families.TryGetValue(name, out faces)) break;
            if (faces == null) faces = _families.Values.FirstOrDefault();
            if (faces == null) return null;
            var face = faces.FirstOrDefault(f => f.Item2 == bold && f.Item3 == italic)
                ?? faces.FirstOrDefault(f => !f.Item2 && !f.Item3) ?? faces[0];
            return new FontResolverInfo(face.Item1, bold && !face.Item2, italic && !face.Item3);
        }

        public byte[] GetFont(string faceName) { return File.ReadAllBytes(faceName); }
    }

    public class HtmlExporter : ExportProvider
    {
        private StringBuilder _sb;
        private Dictionary<RenderObject, string> _anchors;

        protected override void Write(Stream stream)
        {
            _sb = new StringBuilder("<!DOCTYPE html>\n<html><head><meta charset=\"utf-8\"><title></title></head>\n<body>\n");
            _anchors = new Dictionary<RenderObject, string>();
            CollectAnchors(Document.Body);
            int n = 0, count = Document.Body.Children.Count;
            foreach (var child in Document.Body.Children)
            {
                Progress((double)n / Math.Max(1, count));
                if (n++ > 0 && child != null && child.LayoutChangeBefore != null)
                    _sb.Append("<div style=\"page-break-before:always\"></div>\n");
                Obj(child);
            }
            _sb.Append("</body></html>\n");
            var bytes = new UTF8Encoding(false).GetBytes(_sb.ToString());
            stream.Write(bytes, 0, bytes.Length);
            Progress(1);
        }

        private void CollectAnchors(RenderObject o)
        {
            if (o == null) return;
            var toc = o as RenderToc;
            if (toc != null)
                foreach (var i in toc.Items)
                    if (i.Target != null && !_anchors.ContainsKey(i.Target)) _anchors[i.Target] = "toc" + _anchors.Count;
            foreach (var c in o.Children) CollectAnchors(c);
            var t = o as RenderTable;
            if (t != null)
                for (int r = 0; r < t.Rows.Count; r++)
                    for (int c = 0; c < t.Cols.Count; c++) { var cell = t.Cells.Find(r, c); if (cell != null) CollectAnchors(cell.RenderObject); }
        }

        private static string Enc(string s)
        {
            return System.Net.WebUtility.HtmlEncode((s ?? "").Replace("\\\\", "\\")).Replace("\r\n", "\n").Replace("\n", "<br>");
        }

        private static string Pt(Unit u)
        {
            if (u == null || u.IsAuto) return null;
            return u.Units == UnitTypeEnum.Percent ? u.Value.ToString(System.Globalization.CultureInfo.InvariantCulture) + "%"
                : u.ToPoints(0, 10, 0).ToString("0.##", System.Globalization.CultureInfo.InvariantCulture) + "pt";
        }

        private static string Color(System.Drawing.Color c) { return "#" + (c.ToArgb() & 0xFFFFFF).ToString("x6"); }

        /// <summary>Inline CSS for what the style itself sets.</summary>
        private static string Css(Style s, Unit width)
        {
            var css = new StringBuilder();
            Action<string, string> add = (k, v) => { if (v != null) css.Append(k).Append(':').Append(v).Append(';'); };
            add("font-family", s._fontName);
            add("font-size", s._fontSize > 0 ? s._fontSize.Value.ToString(System.Globalization.CultureInfo.InvariantCulture) + "pt" : null);
            add("font-weight", s._bold.HasValue ? (s._bold.Value ? "bold" : "normal") : null);
            add("font-style", s._italic.HasValue ? (s._italic.Value ? "italic" : "normal") : null);
            if (s._underline == true || s._strikeout == true)
                add("text-decoration", (s._underline == true ? "underline " : "") + (s._strikeout == true ? "line-through" : ""));
            add("color", s._textColor.HasValue ? Color(s._textColor.Value) : null);
            add("text-align", s._alignHorz.HasValue ? s._alignHorz.Value.ToString().ToLowerInvariant() : null);
            add("background-color", s.BackColor.A != 0 ? Color(s.BackColor) : null);
            add("width", Pt(width));
            if (s.Padding.IsSet)
                add("padding", string.Join(" ", new[] { s.Padding.Top, s.Padding.Right, s.Padding.Bottom, s.Padding.Left }.Select(Pt)));
            var b = s.Borders;
            foreach (var side in new[] { Tuple.Create("top", b.Top), Tuple.Create("right", b.Right), Tuple.Create("bottom", b.Bottom), Tuple.Create("left", b.Left) })
                if (side.Item2 != null && side.Item2.Pt > 0)
                    add("border-" + side.Item1, Pt(side.Item2.Width) + " solid " + Color(side.Item2.Color));
            return css.Length == 0 ? "" : " style=\"" + css + "\"";
        }

        private void Img(Image img, string size)
        {
            if (img != null)
                _sb.Append("<img src=\"data:image/png;base64,").Append(Convert.ToBase64String(Png(img))).Append('"').Append(size).Append('>');
        }

        private void Obj(RenderObject o)
        {
            if (o == null) return;
            string id;
            if (_anchors.TryGetValue(o, out id)) _sb.Append("<a name=\"").Append(id).Append("\"></a>");
            string css = Css(o.Style, o.Width);
            if (o.BreakBefore == BreakEnum.Page) _sb.Append("<div style=\"page-break-before:always\"></div>");
            if (o is RenderText) _sb.Append("<div").Append(css).Append('>').Append(Enc(((RenderText)o).Text)).Append("</div>\n");
            else if (o is RenderRichText) _sb.Append("<div").Append(css).Append('>').Append(Enc(Layout.RtfToText(((RenderRichText)o).Rtf))).Append("</div>\n");
            else if (o is RenderImage)
            {
                _sb.Append("<div").Append(css).Append('>');
                string w = Pt(o.Width), h = o.Height.Units == UnitTypeEnum.Percent ? null : Pt(o.Height);
                Img(((RenderImage)o).Image, w == null && h == null ? "" : " style=\"" + (w == null ? "" : "width:" + w + ";") + (h == null ? "" : "height:" + h) + "\"");
                _sb.Append("</div>\n");
            }
            else if (o is RenderParagraph)
            {
                _sb.Append("<p").Append(css.Length == 0 ? " style=\"margin:0\"" : css.Replace(" style=\"", " style=\"margin:0;")).Append('>');
                foreach (var po in ((RenderParagraph)o).Content)
                {
                    if (po is ParagraphImage) Img(((ParagraphImage)po).Image, "");
                    else
                    {
                        string tag = po.Style.TextPosition == TextPositionEnum.Superscript ? "sup" : po.Style.TextPosition == TextPositionEnum.Subscript ? "sub" : "span";
                        _sb.Append('<').Append(tag).Append(Css(po.Style, null)).Append('>').Append(Enc(((ParagraphText)po).Text)).Append("</").Append(tag).Append('>');
                    }
                }
                _sb.Append("</p>\n");
            }
            else if (o is RenderToc)
            {
                _sb.Append("<div").Append(css).Append(">\n");
                foreach (var i in ((RenderToc)o).Items)
                {
                    _sb.Append("<div style=\"margin-left:").Append(Math.Max(0, i.Level - 1) * 12).Append("pt\">");
                    if (i.Target != null && _anchors.TryGetValue(i.Target, out id))
                        _sb.Append("<a href=\"#").Append(id).Append("\">").Append(Enc(i.Text)).Append("</a>");
                    else _sb.Append(Enc(i.Text));
                    _sb.Append("</div>\n");
                }
                _sb.Append("</div>\n");
            }
            else if (o is RenderTable) Table((RenderTable)o, css);
            else
            {
                _sb.Append("<div").Append(css).Append(">\n");
                foreach (var c in o.Children) Obj(c);
                _sb.Append("</div>\n");
            }
        }

        private void Table(RenderTable t, string css)
        {
            var grid = t.Style.GridLines.Top;
            _sb.Append("<table cellspacing=\"0\"").Append(grid != null && grid.Pt > 0 ? " border=\"1\"" : "")
               .Append(css.Length == 0 ? " style=\"border-collapse:collapse\"" : css.Replace(" style=\"", " style=\"border-collapse:collapse;")).Append(">\n");
            var covered = new HashSet<long>();
            for (int r = 0; r < t.Rows.Count; r++)
            {
                _sb.Append("<tr").Append(Css(t.Rows[r].Style, null)).Append('>');
                for (int c = 0; c < t.Cols.Count; c++)
                {
                    if (covered.Contains(((long)r << 32) | (uint)c)) continue;
                    var cell = t.Cells.Find(r, c) ?? new TableCell();
                    int sc = Math.Max(1, Math.Min(cell.SpanCols, t.Cols.Count - c)), sr = Math.Max(1, Math.Min(cell.SpanRows, t.Rows.Count - r));
                    for (int i = r; i < r + sr; i++) for (int j = c; j < c + sc; j++) covered.Add(((long)i << 32) | (uint)j);
                    var cellCss = Css(cell.Style, r == 0 && sc == 1 ? t.Cols[c].Width : null);
                    var colBg = t.Cols[c].Style.BackColor;
                    _sb.Append("<td valign=\"top\"").Append(colBg.A != 0 ? " bgcolor=\"" + Color(colBg) + "\"" : "").Append(sc > 1 ? " colspan=\"" + sc + "\"" : "").Append(sr > 1 ? " rowspan=\"" + sr + "\"" : "")
                       .Append(cellCss).Append('>');
                    if (cell.Image != null) Img(cell.Image, cell.Style.ImageAlign.StretchHorz ? " style=\"width:100%\"" : "");
                    Obj(cell.RenderObject);
                    _sb.Append("</td>");
                }
                _sb.Append("</tr>\n");
            }
            _sb.Append("</table>\n");
        }
    }

    public class RtfExporter : ExportProvider
    {
        private readonly List<string> _fonts = new List<string>();
        private readonly List<System.Drawing.Color> _colors = new List<System.Drawing.Color>();
        private double _width;

        protected override void Write(Stream stream)
        {
            _fonts.Clear(); _colors.Clear();
            var body = new StringBuilder();
            var root = TextProps.Default.Merge(Document.Body.Style);
            var children = Document.Body.Children.Where(c => c != null).ToList();
            for (int n = 0; n < children.Count; n++)
            {
                Progress((double)n / children.Count);
                var child = children[n];
                var pl = child.LayoutChangeBefore != null ? child.LayoutChangeBefore.PageLayout : null;
                if (pl != null || n == 0)
                {
                    var ps = (pl != null ? pl.PageSettings : null) ?? new C1PageSettings();
                    double pw = ps.Landscape ? 792 : 612, ph = ps.Landscape ? 612 : 792;
                    double ml = Unit.Pt(ps.LeftMargin, pw, 10, 72), mr = Unit.Pt(ps.RightMargin, pw, 10, 72);
                    _width = pw - ml - mr;
                    if (n > 0) body.Append("\\sect");
                    body.AppendFormat("\\sectd{0}\\pgwsxn{1}\\pghsxn{2}\\marglsxn{3}\\margrsxn{4}\\margtsxn{5}\\margbsxn{6}{7}\n",
                        ps.Landscape ? "\\lndscpsxn" : "", Tw(pw), Tw(ph), Tw(ml), Tw(mr),
                        Tw(Unit.Pt(ps.TopMargin, ph, 10, 72)), Tw(Unit.Pt(ps.BottomMargin, ph, 10, 72)),
                        n == 0 && child.PageNumberingChange != null ? "\\pgnrestart\\pgnstarts" + child.PageNumberingChange.Value : "");
                    if (pl != null && pl.PageHeader != null) { body.Append("{\\header "); Obj(body, pl.PageHeader, root, 0, false, true); body.Append("}\n"); }
                    if (pl != null && pl.PageFooter != null) { body.Append("{\\footer "); Obj(body, pl.PageFooter, root, 0, false, true); body.Append("}\n"); }
                }
                Obj(body, child, root, 0, false, false);
            }
            var doc = new StringBuilder("{\\rtf1\\ansi\\ansicpg1252\\deff0\n{\\fonttbl");
            for (int i = 0; i < _fonts.Count; i++) doc.Append("{\\f").Append(i).Append("\\fnil ").Append(_fonts[i]).Append(";}");
            doc.Append("}\n{\\colortbl;");
            foreach (var c in _colors) doc.AppendFormat("\\red{0}\\green{1}\\blue{2};", c.R, c.G, c.B);
            doc.Append("}\n").Append(body).Append("}\n");
            var bytes = Encoding.ASCII.GetBytes(doc.ToString());
            stream.Write(bytes, 0, bytes.Length);
            Progress(1);
        }

        private static int Tw(double pt) { return (int)Math.Round(pt * 20); }

        private int ColorIndex(System.Drawing.Color c)
        {
            c = System.Drawing.Color.FromArgb(c.R, c.G, c.B);
            int i = _colors.IndexOf(c);
            if (i < 0) { _colors.Add(c); i = _colors.Count - 1; }
            return i + 1;
        }

        private string Fmt(TextProps p)
        {
            int f = _fonts.IndexOf(p.Font.Name);
            if (f < 0) { _fonts.Add(p.Font.Name); f = _fonts.Count - 1; }
            var s = new StringBuilder("\\plain\\f" + f + "\\fs" + (int)Math.Round(p.Font.Size * 2) + "\\cf" + ColorIndex(p.Color));
            if (p.Font.Bold) s.Append("\\b");
            if (p.Font.Italic) s.Append("\\i");
            if (p.Font.Underline) s.Append("\\ul");
            if (p.Font.Strikeout) s.Append("\\strike");
            if (p.Position == TextPositionEnum.Superscript) s.Append("\\super");
            if (p.Position == TextPositionEnum.Subscript) s.Append("\\sub");
            return s.Append(' ').ToString();
        }

        private static string Esc(string text, bool fields)
        {
            var s = new StringBuilder();
            foreach (char ch in (text ?? "").Replace("\\\\", "\\").Replace("\r\n", "\n"))
            {
                if (ch == '\\' || ch == '{' || ch == '}') s.Append('\\').Append(ch);
                else if (ch == '\n') s.Append("\\line ");
                else if (ch == '\t') s.Append("\\tab ");
                else if (ch > 127) s.Append("\\u").Append((short)ch).Append('?');
                else s.Append(ch);
            }
            return fields ? s.ToString().Replace("[PageNo]", "{\\field{\\*\\fldinst PAGE}{\\fldrslt 1}}") : s.ToString();
        }

        private static string Pict(Image img, double maxPt)
        {
            if (img == null) return "";
            double w = img.Width * 0.75, h = img.Height * 0.75;
            if (maxPt > 0 && w > maxPt) { h *= maxPt / w; w = maxPt; }
            var hex = BitConverter.ToString(Png(img)).Replace("-", "");
            return "{\\pict\\pngblip\\picw" + img.Width + "\\pich" + img.Height + "\\picwgoal" + Tw(w) + "\\pichgoal" + Tw(h) + "\n" + hex + "}";
        }

        private void Para(StringBuilder sb, double indent, TextProps p, bool inCell, string runs)
        {
            string align = p.Align == AlignHorzEnum.Center ? "\\qc" : p.Align == AlignHorzEnum.Right ? "\\qr" : p.Align == AlignHorzEnum.Justify ? "\\qj" : "\\ql";
            sb.Append("\\pard").Append(inCell ? "\\intbl" : "").Append(align).Append("\\li").Append(Tw(indent)).Append(' ')
              .Append(runs).Append("\\par\n");
        }

        private void Obj(StringBuilder sb, RenderObject o, TextProps inherited, double indent, bool inCell, bool fields)
        {
            if (o == null) return;
            var p = inherited.Merge(o.Style);
            if (o.BreakBefore == BreakEnum.Page && !inCell && !fields) sb.Append("\\page\n");
            double ind = indent + o.Style.Padding.Left.ToPoints(_width, p.Font.Size, 0);
            if (o is RenderText) Para(sb, ind, p, inCell, Fmt(p) + Esc(((RenderText)o).Text, fields));
            else if (o is RenderRichText) Para(sb, ind, p, inCell, Fmt(p) + Esc(Layout.RtfToText(((RenderRichText)o).Rtf), false));
            else if (o is RenderImage) Para(sb, ind, p, inCell, Pict(((RenderImage)o).Image, _width));
            else if (o is RenderParagraph)
            {
                var runs = new StringBuilder();
                foreach (var po in ((RenderParagraph)o).Content)
                    runs.Append(po is ParagraphImage ? Pict(((ParagraphImage)po).Image, _width)
                        : "{" + Fmt(p.Merge(po.Style)) + Esc(((ParagraphText)po).Text, fields) + "}");
                Para(sb, ind, p, inCell, runs.ToString());
            }
            else if (o is RenderToc)
                foreach (var i in ((RenderToc)o).Items) Para(sb, ind + Math.Max(0, i.Level - 1) * 12, p, inCell, Fmt(p) + Esc(i.Text, false));
            else if (o is RenderTable) Table(sb, (RenderTable)o, p, ind, inCell, fields);
            else foreach (var c in o.Children) Obj(sb, c, p, ind, inCell, fields);
        }

        /// <summary>A table as RTF rows; a table inside a cell becomes lines of tab-separated text.</summary>
        private void Table(StringBuilder sb, RenderTable t, TextProps p, double indent, bool inCell, bool fields)
        {
            int nr = t.Rows.Count, nc = t.Cols.Count;
            if (inCell)
            {
                for (int r = 0; r < nr; r++)
                {
                    var line = new StringBuilder();
                    for (int c = 0; c < nc; c++)
                    {
                        var cell = t.Cells.Find(r, c);
                        var inner = new StringBuilder();
                        if (cell != null) Obj(inner, cell.RenderObject, p, 0, true, fields);
                        line.Append(c > 0 ? "\\tab " : "").Append(System.Text.RegularExpressions.Regex.Replace(inner.ToString(), @"\\pard\\intbl\\q[lcrj]\\li\d+ |\\par\n", ""));
                    }
                    Para(sb, indent, p, true, line.ToString());
                }
                return;
            }
            double tw = Math.Max(72, Unit.Pt(t.Width, _width, p.Font.Size, _width) - indent);
            if (tw > _width - indent) tw = _width - indent;
            var widths = Layout.ColumnWidths(t, tw, _width, p);
            var grid = t.Style.GridLines.Top;
            string border = grid != null && grid.Pt > 0
                ? string.Concat(new[] { "t", "l", "b", "r" }.Select(s => "\\clbrdr" + s + "\\brdrs\\brdrw" + Math.Max(1, Tw(grid.Pt)))) : "";
            for (int r = 0; r < nr; r++)
            {
                var defs = new StringBuilder("\\trowd\\trgaph60\\trleft" + Tw(indent));
                var cells = new StringBuilder();
                double x = indent;
                for (int c = 0; c < nc; c++)
                {
                    var cell = t.Cells.Find(r, c) ?? new TableCell();
                    int sc = Math.Max(1, Math.Min(cell.SpanCols, nc - c));
                    double w = 0;
                    for (int j = c; j < c + sc; j++) w += widths[j];
                    x += w;
                    var bg = cell.Style.BackColor.A != 0 ? cell.Style.BackColor : t.Rows[r].Style.BackColor.A != 0 ? t.Rows[r].Style.BackColor : t.Cols[c].Style.BackColor;
                    defs.Append(border).Append(bg.A != 0 ? "\\clcbpat" + ColorIndex(bg) : "").Append("\\cellx").Append(Tw(x));
                    var inner = new StringBuilder();
                    var cp = p.Merge(t.Cols[c].Style).Merge(t.Rows[r].Style).Merge(cell.Style);
                    if (cell.Image != null) Para(inner, 0, cp, true, Pict(cell.Image, w));
                    Obj(inner, cell.RenderObject, cp, 0, true, fields);
                    string content = inner.ToString();
                    int last = content.LastIndexOf("\\par\n", StringComparison.Ordinal);
                    cells.Append(last < 0 ? "\\pard\\intbl\\cell\n" : content.Substring(0, last) + "\\cell\n" + content.Substring(last + 5));
                    c += sc - 1;
                }
                sb.Append(defs).Append('\n').Append(cells).Append("\\row\n");
            }
            sb.Append("\\pard\n");
        }
    }
}
