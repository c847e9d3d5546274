// Stand-in for ComponentOne C1Preview: lays the render objects out into pages of plain
// drawing items (text, images, fills, lines) in points. Objects stack top to bottom; pages
// break between lines, children and table rows, never inside an object that is kept whole.
// The measuring is handed in, so screen/print and PDF each lay out with their own fonts.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;

namespace C1.C1Preview
{
    /// <summary>
    /// Lays a print document out into pages of positioned drawing items, measured in points. An
    /// injected IMeasurer sizes the text. Lay turns each render object into a Box of items relative
    /// to its own top-left corner. The Box also records candidate break offsets and forced page
    /// breaks, and these move with it when it is nested into a parent. Run groups the body's
    /// children into segments by page layout and stacks each segment into one tall Box. It then
    /// cuts that Box into pages: at a forced break if one falls in range, otherwise at the lowest
    /// allowed break that still fits, otherwise at the page height. Paginate runs twice when a
    /// table of contents has targets: the first pass records each target's page from its anchor
    /// item, and the second prints those numbers.
    /// </summary>
    internal interface IMeasurer
    {
        double Width(string text, FontSpec font);
        double LineHeight(FontSpec font);
    }

    internal sealed class FontSpec
    {
        public string Name; public float Size; public bool Bold, Italic, Underline, Strikeout;
        public string Key { get { return Name + "|" + Size + "|" + Bold + Italic + Underline + Strikeout; } }
        public FontStyle GdiStyle
        {
            get
            {
                return (Bold ? FontStyle.Bold : 0) | (Italic ? FontStyle.Italic : 0)
                    | (Underline ? FontStyle.Underline : 0) | (Strikeout ? FontStyle.Strikeout : 0);
            }
        }
    }

    /// <summary>Resolved ambient style values, passed from parent to child.</summary>
    internal struct TextProps
    {
        public FontSpec Font; public Color Color; public AlignHorzEnum Align; public double LineSpacing;
        public TextPositionEnum Position;

        public static TextProps Default
        {
            get { return new TextProps { Font = new FontSpec { Name = "Arial", Size = 10 }, Color = Color.Black, LineSpacing = 100 }; }
        }

        public TextProps Merge(Style s)
        {
            if (s == null) return this;
            var p = this;
            var f = Font;
            p.Font = new FontSpec
            {
                Name = s._fontName ?? f.Name, Size = s._fontSize > 0 ? s._fontSize.Value : f.Size,
                Bold = s._bold ?? f.Bold, Italic = s._italic ?? f.Italic,
                Underline = s._underline ?? f.Underline, Strikeout = s._strikeout ?? f.Strikeout
            };
            if (s._textColor.HasValue && s._textColor.Value.A != 0) p.Color = s._textColor.Value;
            if (s._alignHorz.HasValue) p.Align = s._alignHorz.Value;
            if (s._lineSpacing > 0) p.LineSpacing = s._lineSpacing.Value;
            if (s._textPosition.HasValue) p.Position = s._textPosition.Value;
            return p;
        }
    }

    internal enum ItemKind { Text, Image, Fill, Line, Anchor }

    /// <summary>One drawing: a line goes from (X, Y) to (X + W, Y + H).</summary>
    internal sealed class Item
    {
        public ItemKind Kind; public double X, Y, W, H;
        public string Text; public FontSpec Font; public Color Color; public double LineWidth;
        public Image Image; public RenderObject Target;
        public Item Copy() { return (Item)MemberwiseClone(); }
    }

    internal sealed class Box
    {
        public double W, H;
        public readonly List<Item> Items = new List<Item>();
        public readonly List<double> Breaks = new List<double>();
        public readonly List<double> Forced = new List<double>();

        public void Add(Box b, double dx, double dy, bool withBreaks)
        {
            foreach (var i in b.Items) { i.X += dx; i.Y += dy; Items.Add(i); }
            if (withBreaks) Breaks.AddRange(b.Breaks.Select(y => y + dy));
            Forced.AddRange(b.Forced.Select(y => y + dy));
        }

        public void Line(double x, double y, double w, double h, LineDef ld)
        {
            if (ld == null || ld.Pt <= 0 || ld.Color.A == 0) return;
            Items.Add(new Item { Kind = ItemKind.Line, X = x, Y = y, W = w, H = h, LineWidth = ld.Pt, Color = ld.Color });
        }

        public void Fill(double x, double y, double w, double h, Color c)
        {
            if (c.A != 0) Items.Add(new Item { Kind = ItemKind.Fill, X = x, Y = y, W = w, H = h, Color = c });
        }

        public void Frame(double x, double y, double w, double h, Borders b)
        {
            Line(x, y, w, 0, b.Top); Line(x, y + h, w, 0, b.Bottom);
            Line(x, y, 0, h, b.Left); Line(x + w, y, 0, h, b.Right);
        }
    }

    internal sealed class Page
    {
        public double Width, Height;
        public bool Landscape;
        public readonly List<Item> Items = new List<Item>();
    }

    internal sealed class Layout
    {
        private const double Eps = 0.01;
        private readonly IMeasurer _m;
        private readonly HashSet<RenderObject> _targets;
        private readonly Dictionary<RenderObject, int> _pageOf;
        private double _pageHeight = 1e9;
        private int _pageNo;

        private Layout(IMeasurer m, HashSet<RenderObject> targets, Dictionary<RenderObject, int> pageOf)
        {
            _m = m; _targets = targets; _pageOf = pageOf;
        }

        /// <summary>Pages of the document; run twice when a table of contents needs page numbers.</summary>
        internal static List<Page> Paginate(C1PrintDocument doc, IMeasurer m, Action<double> progress)
        {
            var targets = new HashSet<RenderObject>();
            CollectTargets(doc.Body, targets);
            var pageOf = new Dictionary<RenderObject, int>();
            var pages = new Layout(m, targets, null).Run(doc, pageOf, progress);
            if (targets.Count > 0) pages = new Layout(m, targets, pageOf).Run(doc, new Dictionary<RenderObject, int>(), progress);
            return pages;
        }

        private static void CollectTargets(RenderObject o, HashSet<RenderObject> set)
        {
            var toc = o as RenderToc;
            if (toc != null) foreach (var i in toc.Items) if (i.Target != null) set.Add(i.Target);
            foreach (var c in o.Children) if (c != null) CollectTargets(c, set);
            var t = o as RenderTable;
            if (t != null)
                for (int r = 0; r < t.Rows.Count; r++)
                    for (int c = 0; c < t.Cols.Count; c++)
                    {
                        var cell = t.Cells.Find(r, c);
                        if (cell != null && cell.RenderObject != null) CollectTargets(cell.RenderObject, set);
                    }
        }

        private List<Page> Run(C1PrintDocument doc, Dictionary<RenderObject, int> pageOf, Action<double> progress)
        {
            var pages = new List<Page>();
            var root = TextProps.Default.Merge(doc.Style);
            // Segments: a child with a new page layout starts one; the rest follow in it.
            var segments = new List<KeyValuePair<PageLayout, List<RenderObject>>>();
            PageLayout current = new PageLayout();
            foreach (var child in doc.Body.Children)
            {
                if (child == null) continue;
                var change = child.LayoutChangeBefore != null ? child.LayoutChangeBefore.PageLayout : null;
                if (change != null || segments.Count == 0)
                {
                    current = change ?? current;
                    segments.Add(new KeyValuePair<PageLayout, List<RenderObject>>(current, new List<RenderObject>()));
                }
                segments[segments.Count - 1].Value.Add(child);
            }
            int pageNo = 0;
            for (int si = 0; si < segments.Count; si++)
            {
                if (progress != null) progress((double)si / segments.Count);
                var pl = segments[si].Key;
                var ps = pl.PageSettings ?? new C1PageSettings();
                double pw = 612, ph = 792;
                if (ps.Landscape) { pw = 792; ph = 612; }
                double ml = Unit.Pt(ps.LeftMargin, pw, 10, 72), mr = Unit.Pt(ps.RightMargin, pw, 10, 72);
                double mt = Unit.Pt(ps.TopMargin, ph, 10, 72), mb = Unit.Pt(ps.BottomMargin, ph, 10, 72);
                double cw = Math.Max(72, pw - ml - mr);
                _pageNo = 0;
                double hh = pl.PageHeader != null ? Lay(pl.PageHeader, cw, root).H : 0;
                double fh = pl.PageFooter != null ? Lay(pl.PageFooter, cw, root).H : 0;
                double avail = Math.Max(36, ph - mt - mb - hh - fh);
                _pageHeight = avail;
                var content = Stack(segments[si].Value, cw, root);
                if (content.H <= Eps && content.Items.Count == 0) continue;
                var first = segments[si].Value[0].PageNumberingChange;
                // Reset sets the numbering back to normal: pages numbered by their place in the document, from Value.
                if (first != null && first.Mode == PageNumberingChangeModeEnum.Reset) pageNo = pages.Count + first.Value - 1;

                double pos = 0;
                while (pos < content.H - Eps || pos == 0)
                {
                    double limit = pos + avail, cut;
                    var forced = content.Forced.Where(y => y > pos + Eps && y <= limit + Eps).ToList();
                    var breaks = content.Breaks.Where(y => y > pos + Eps && y <= limit + Eps).ToList();
                    if (forced.Count > 0) cut = forced.Min();
                    else if (content.H <= limit + Eps) cut = Math.Max(content.H, pos + Eps * 2);
                    else cut = breaks.Count > 0 ? breaks.Max() : limit;

                    var page = new Page { Width = pw, Height = ph, Landscape = ps.Landscape };
                    _pageNo = pageNo + 1;
                    foreach (var it in content.Items)
                    {
                        Item c = null;
                        if (it.Kind == ItemKind.Fill || (it.Kind == ItemKind.Line && it.H > 0))
                        {
                            double y0 = Math.Max(it.Y, pos), y1 = Math.Min(it.Y + it.H, cut);
                            if (y1 > y0) { c = it.Copy(); c.Y = y0; c.H = y1 - y0; }
                        }
                        else if (it.Y >= pos - Eps && it.Y < cut - Eps) c = it.Copy();
                        if (c == null) continue;
                        c.X += ml; c.Y += mt + hh - pos;
                        if (c.Kind == ItemKind.Anchor && !pageOf.ContainsKey(c.Target)) pageOf[c.Target] = _pageNo;
                        page.Items.Add(c);
                    }
                    if (page.Items.Count == 0 && pos > 0) { pos = cut; continue; }
                    pageNo++;
                    if (pl.PageHeader != null) Place(page, Lay(pl.PageHeader, cw, root), ml, mt);
                    if (pl.PageFooter != null) Place(page, Lay(pl.PageFooter, cw, root), ml, ph - mb - fh);
                    pages.Add(page);
                    pos = cut;
                }
            }
            if (pages.Count == 0) pages.Add(new Page { Width = 612, Height = 792 });
            return pages;
        }

        private static void Place(Page page, Box b, double x, double y)
        {
            foreach (var i in b.Items) { i.X += x; i.Y += y; page.Items.Add(i); }
        }

        private Box Stack(IList<RenderObject> children, double cw, TextProps p)
        {
            var b = new Box { W = cw };
            var named = new Dictionary<string, PointF>(StringComparer.OrdinalIgnoreCase);
            double y = 0;
            foreach (var child in children)
            {
                if (child == null) continue;
                var cb = Lay(child, cw, p);
                double x = 0;
                if (cb.W < cw - Eps)
                {
                    var fa = child.Style.FlowAlign;
                    x = fa == FlowAlignEnum.Center ? (cw - cb.W) / 2 : fa == FlowAlignEnum.Right ? cw - cb.W : 0;
                }
                // A position given as "name.x"/"name.y" puts the object over that sibling.
                string reference = child.Y != null && child.Y.Expression != null ? child.Y.Expression
                    : child.X != null ? child.X.Expression : null;
                PointF at;
                if (reference != null && named.TryGetValue(reference.Split('.')[0], out at))
                {
                    b.Add(cb, at.X, at.Y, false);
                    b.H = Math.Max(b.H, at.Y + cb.H);
                    continue;
                }
                if (child.BreakBefore == BreakEnum.Page) b.Forced.Add(y);
                if (y > 0) b.Breaks.Add(y);
                b.Add(cb, x, y, true);
                if (child.Name != null) named[child.Name] = new PointF((float)x, (float)y);
                y += cb.H;
                b.H = Math.Max(b.H, y);
            }
            return b;
        }

        private Box Lay(RenderObject o, double avail, TextProps inherited)
        {
            var p = inherited.Merge(o.Style);
            var s = o.Style;
            double fs = p.Font.Size;
            double w = Unit.Pt(o.Width, avail, fs, avail);
            if (w <= 0 || w > avail) w = avail;
            double pl = s.Padding.Left.ToPoints(w, fs, 0), pr = s.Padding.Right.ToPoints(w, fs, 0);
            double pt = s.Padding.Top.ToPoints(w, fs, 0), pb = s.Padding.Bottom.ToPoints(w, fs, 0);
            double cw = Math.Max(1, w - pl - pr);
            Box content;
            if (o is RenderTable) content = LayTable((RenderTable)o, cw, p, avail);
            else if (o is RenderText) content = LayText(Expand(((RenderText)o).Text), cw, p);
            else if (o is RenderRichText) content = LayText(RtfToText(((RenderRichText)o).Rtf), cw, p);
            else if (o is RenderParagraph) content = LayParagraph((RenderParagraph)o, cw, p);
            else if (o is RenderToc) content = LayToc((RenderToc)o, cw, p);
            else if (o is RenderImage)
            {
                content = ImageBox(((RenderImage)o).Image, cw, false, true, ImageAlignHorzEnum.Left,
                    Unit.Pt(o.Width, avail, fs, 0) - pl - pr, Unit.Pt(o.Height, 0, fs, 0) - pt - pb);
                content.W = content.Items.Count > 0 ? content.Items[0].W : 0;
                w = content.W + pl + pr;
            }
            else content = Stack(o.Children, cw, p);

            var box = new Box { W = w };
            double h = content.H + pt + pb;
            if (!(o is RenderImage) && o.Height != null && o.Height.Units != UnitTypeEnum.Percent)
                h = Math.Max(h, Unit.Pt(o.Height, 0, fs, 0));
            box.H = h;
            box.Fill(0, 0, w, h, s.BackColor);
            if (_targets.Contains(o)) box.Items.Add(new Item { Kind = ItemKind.Anchor, Target = o });
            box.Add(content, pl, pt, true);
            box.Frame(0, 0, w, h, s.Borders);
            if (o.SplitVertBehavior == SplitBehaviorEnum.Never
                || (o.SplitVertBehavior == SplitBehaviorEnum.SplitIfLarge && h <= _pageHeight))
                box.Breaks.Clear();
            return box;
        }

        // ---- text ----

        private string Expand(string text)
        {
            text = text ?? "";
            // Only [PageNo] is replaced, and only while pages are being cut. C1Preview also
            // resolves tags such as [PageCount] in text, which this stub leaves as written.
            if (_pageNo > 0) text = text.Replace("[PageNo]", _pageNo.ToString());
            return text.Replace("\\\\", "\\");
        }

        /// <summary>
        /// Rich text is reduced to plain text here, so fonts, colours and other RTF formatting are
        /// dropped. C1Preview's RenderRichText draws the RTF with its formatting.
        /// </summary>
        internal static string RtfToText(string rtf)
        {
            if (string.IsNullOrEmpty(rtf)) return "";
            var s = Regex.Replace(rtf, @"[\r\n]", "");
            s = Regex.Replace(s, @"\{\\(\*|fonttbl|colortbl|stylesheet|info|pict)([^{}]|\{[^{}]*\})*\}", "");
            s = Regex.Replace(s, @"\\(par|line)\b ?", "\n");
            s = Regex.Replace(s, @"\\'([0-9a-fA-F]{2})", m => ((char)Convert.ToInt32(m.Groups[1].Value, 16)).ToString());
            s = Regex.Replace(s, @"\\([{}\\])", "\u0001$1");
            s = Regex.Replace(s, @"\\[a-zA-Z]+-?\d* ?|[{}]", "");
            return s.Replace("\u0001", "").Trim('\n');
        }

        private double LineH(TextProps p)
        {
            return _m.LineHeight(p.Font) * (p.LineSpacing > 0 ? p.LineSpacing : 100) / 100;
        }

        private List<string> Wrap(string text, double width, FontSpec f)
        {
            var lines = new List<string>();
            foreach (var para in text.Replace("\r\n", "\n").Split('\n'))
            {
                string line = "";
                foreach (var word in Regex.Split(para, @"(?<= )"))
                {
                    if (word.Length == 0) continue;
                    if (line.Length > 0 && _m.Width((line + word).TrimEnd(), f) > width)
                    {
                        lines.Add(line.TrimEnd());
                        line = "";
                    }
                    if (line.Length == 0 && _m.Width(word.TrimEnd(), f) > width)
                    {
                        // A word wider than the line is broken by characters.
                        string part = "";
                        foreach (char ch in word)
                        {
                            if (part.Length > 0 && _m.Width(part + ch, f) > width) { lines.Add(part); part = ""; }
                            part += ch;
                        }
                        line = part;
                    }
                    else line += word;
                }
                lines.Add(line.TrimEnd());
            }
            return lines;
        }

        private Box LayText(string text, double cw, TextProps p)
        {
            var b = new Box { W = cw };
            double lh = LineH(p), th = _m.LineHeight(p.Font);
            foreach (var line in Wrap(text, cw, p.Font))
            {
                if (b.H > 0) b.Breaks.Add(b.H);
                double lw = _m.Width(line, p.Font);
                if (line.Length > 0)
                    b.Items.Add(new Item { Kind = ItemKind.Text, X = AlignX(p.Align, cw, lw), Y = b.H, W = lw, H = th,
                        Text = line, Font = p.Font, Color = p.Color });
                b.H += lh;
            }
            return b;
        }

        private static double AlignX(AlignHorzEnum a, double cw, double w)
        {
            return a == AlignHorzEnum.Center ? (cw - w) / 2 : a == AlignHorzEnum.Right ? cw - w : 0;
        }

        private Box LayParagraph(RenderParagraph par, double cw, TextProps p)
        {
            var b = new Box { W = cw };
            var line = new List<Item>();
            var raised = new HashSet<Item>();
            double x = 0;
            Action flush = () =>
            {
                double lh = line.Count == 0 ? LineH(p) : line.Max(i => i.Kind == ItemKind.Text ? i.H * p.LineSpacing / 100 : i.H);
                double dx = AlignX(p.Align, cw, line.Count == 0 ? 0 : line.Max(i => i.X + i.W));
                if (b.H > 0) b.Breaks.Add(b.H);
                foreach (var i in line)
                {
                    i.X += dx;
                    i.Y = b.H + (raised.Contains(i) ? 0 : lh - i.H);
                    b.Items.Add(i);
                }
                b.H += lh; line.Clear(); x = 0;
            };
            foreach (var po in par.Content)
            {
                var img = po as ParagraphImage;
                if (img != null)
                {
                    if (img.Image == null) continue;
                    double iw = img.Image.Width * 0.75, ih = img.Image.Height * 0.75;
                    if (iw > cw) { ih *= cw / iw; iw = cw; }
                    if (x > 0 && x + iw > cw) flush();
                    line.Add(new Item { Kind = ItemKind.Image, X = x, W = iw, H = ih, Image = img.Image });
                    x += iw;
                    continue;
                }
                var rp = p.Merge(po.Style);
                if (rp.Position != TextPositionEnum.Normal)
                    rp.Font = new FontSpec { Name = rp.Font.Name, Size = rp.Font.Size * 0.7f, Bold = rp.Font.Bold, Italic = rp.Font.Italic };
                string[] parts = Expand(((ParagraphText)po).Text).Replace("\r\n", "\n").Split('\n');
                for (int k = 0; k < parts.Length; k++)
                {
                    if (k > 0) flush();
                    foreach (var word in Regex.Split(parts[k], @"(?<= )"))
                    {
                        if (word.Length == 0) continue;
                        var chunks = _m.Width(word.TrimEnd(), rp.Font) > cw ? Wrap(word, cw, rp.Font) : new List<string> { word };
                        for (int n = 0; n < chunks.Count; n++)
                        {
                            double ww = _m.Width(chunks[n].TrimEnd(), rp.Font);
                            if (n > 0 || (x > 0 && x + ww > cw)) flush();
                            var it = new Item { Kind = ItemKind.Text, X = x, W = ww, H = _m.LineHeight(rp.Font), Text = chunks[n],
                                Font = rp.Font, Color = rp.Color };
                            if (rp.Position == TextPositionEnum.Superscript) raised.Add(it);
                            line.Add(it);
                            x += _m.Width(chunks[n], rp.Font);
                        }
                    }
                }
            }
            if (line.Count > 0 || b.H == 0) flush();
            return b;
        }

        private Box LayToc(RenderToc toc, double cw, TextProps p)
        {
            var b = new Box { W = cw };
            double lh = LineH(p), numW = _m.Width("0000", p.Font);
            foreach (var item in toc.Items)
            {
                if (b.H > 0) b.Breaks.Add(b.H);
                double indent = Math.Max(0, item.Level - 1) * 12;
                var tb = LayText(Expand(item.Text), Math.Max(12, cw - indent - numW), p);
                b.Add(tb, indent, b.H, false);
                int page;
                if (_pageOf != null && item.Target != null && _pageOf.TryGetValue(item.Target, out page))
                {
                    string n = page.ToString();
                    double nw = _m.Width(n, p.Font);
                    b.Items.Add(new Item { Kind = ItemKind.Text, X = cw - nw, Y = b.H + tb.H - lh, W = nw, H = lh,
                        Text = n, Font = p.Font, Color = p.Color });
                }
                b.H += Math.Max(tb.H, lh);
            }
            return b;
        }

        // ---- images ----

        /// <summary>An image in a box of width cw: its own size, the given one, or stretched to cw; never taller than a page.</summary>
        private Box ImageBox(Image img, double cw, bool stretchH, bool keepAspect, ImageAlignHorzEnum align, double ew, double eh)
        {
            var b = new Box { W = cw };
            if (img == null) return b;
            double nw = img.Width * 0.75, nh = img.Height * 0.75;
            double w = ew > 0 ? ew : stretchH ? cw : nw;
            double h = eh > 0 ? eh : keepAspect ? nh * w / nw : nh;
            if (w > cw) { if (keepAspect) h *= cw / w; w = cw; }
            if (h > _pageHeight) { if (keepAspect) w *= _pageHeight / h; h = _pageHeight; }
            b.H = h;
            b.Items.Add(new Item { Kind = ItemKind.Image, X = AlignX((AlignHorzEnum)align, cw, w), W = w, H = h, Image = img });
            return b;
        }

        // ---- tables ----

        /// <summary>Preferred width of simple content; -1 for content that takes what it is given.</summary>
        private double Pref(RenderObject o, TextProps p)
        {
            if (o == null) return 0;
            p = p.Merge(o.Style);
            double pads = o.Style.Padding.Left.ToPoints(0, p.Font.Size, 0) + o.Style.Padding.Right.ToPoints(0, p.Font.Size, 0);
            if (o.Width != null && !o.Width.IsAuto && o.Width.Units != UnitTypeEnum.Percent) return Unit.Pt(o.Width, 0, p.Font.Size, 0);
            string text = o is RenderText ? Expand(((RenderText)o).Text) : o is RenderRichText ? RtfToText(((RenderRichText)o).Rtf) : null;
            if (text != null) return pads + text.Split('\n').Max(l => _m.Width(l, p.Font));
            if (o is RenderImage) return pads + (((RenderImage)o).Image == null ? 0 : ((RenderImage)o).Image.Width * 0.75);
            var par = o as RenderParagraph;
            if (par != null)
                return pads + par.Content.Sum(c => c is ParagraphImage
                    ? (((ParagraphImage)c).Image == null ? 0 : ((ParagraphImage)c).Image.Width * 0.75)
                    : _m.Width(((ParagraphText)c).Text ?? "", p.Merge(c.Style).Font));
            return -1;
        }

        /// <summary>Widths of a table's columns, as the layout gives them (for the RTF writer).</summary>
        internal static double[] ColumnWidths(RenderTable t, double tw, double container, TextProps tp)
        {
            var l = new Layout(GdiMeasurer.Instance, new HashSet<RenderObject>(), null);
            TableCell[,] anchor; TextProps[,] props; double[,,] pad;
            l.Prepare(t, tw, tp, out anchor, out props, out pad);
            return l.ColWidths(t, tw, container, tp, anchor, props, pad);
        }

        private void Prepare(RenderTable t, double tw, TextProps tp, out TableCell[,] anchor, out TextProps[,] props, out double[,,] pad)
        {
            int nr = t.Rows.Count, nc = t.Cols.Count;
            anchor = new TableCell[nr, nc];
            var covered = new bool[nr, nc];
            props = new TextProps[nr, nc];
            pad = new double[nr, nc, 4];
            for (int r = 0; r < nr; r++)
                for (int c = 0; c < nc; c++)
                {
                    if (covered[r, c]) continue;
                    var cell = t.Cells.Find(r, c) ?? new TableCell();
                    cell.SpanCols = Math.Max(1, Math.Min(cell.SpanCols, nc - c));
                    cell.SpanRows = Math.Max(1, Math.Min(cell.SpanRows, nr - r));
                    anchor[r, c] = cell;
                    for (int i = r; i < r + cell.SpanRows; i++)
                        for (int j = c; j < c + cell.SpanCols; j++) covered[i, j] = true;
                    props[r, c] = tp.Merge(t.Cols[c].Style).Merge(t.Rows[r].Style).Merge(cell.Style);
                    var po = cell.CellStyle.Padding.IsSet ? cell.CellStyle.Padding : t.CellStyle.Padding;
                    double fs = props[r, c].Font.Size;
                    pad[r, c, 0] = po.Left.ToPoints(tw, fs, 0); pad[r, c, 1] = po.Right.ToPoints(tw, fs, 0);
                    pad[r, c, 2] = po.Top.ToPoints(tw, fs, 0); pad[r, c, 3] = po.Bottom.ToPoints(tw, fs, 0);
                }
        }

        /// <summary>Set widths first (a percentage is of the table's container); the other columns by their content, or share what is left.</summary>
        private double[] ColWidths(RenderTable t, double tw, double container, TextProps tp, TableCell[,] anchor, TextProps[,] props, double[,,] pad)
        {
            int nr = t.Rows.Count, nc = t.Cols.Count;
            var cwid = new double[nc];
            var auto = new bool[nc];
            var pref = new double[nc];
            for (int c = 0; c < nc; c++)
            {
                var u = t.Cols[c].Width;
                double v = u == null || u.IsAuto ? 0 : u.ToPoints(container, tp.Font.Size, 0);
                if (v > 0) { cwid[c] = v; continue; }
                auto[c] = true;
                for (int r = 0; r < nr; r++)
                {
                    var cell = anchor[r, c];
                    if (cell == null || cell.SpanCols != 1 || pref[c] < 0) continue;
                    double pc = cell.Image != null ? cell.Image.Width * 0.75 : Pref(cell.RenderObject, props[r, c]);
                    pref[c] = pc < 0 ? -1 : Math.Max(pref[c], pc + pad[r, c, 0] + pad[r, c, 1]);
                }
            }
            double rem = tw - cwid.Sum();
            int flex = Enumerable.Range(0, nc).Count(c => auto[c] && pref[c] < 0);
            int autos = auto.Count(a => a);
            double prefSum = Enumerable.Range(0, nc).Where(c => auto[c] && pref[c] > 0).Sum(c => pref[c]);
            if (autos > 0 && rem <= 0) { for (int c = 0; c < nc; c++) if (auto[c]) cwid[c] = tw / nc; }
            else if (flex > 0)
            {
                double k = prefSum > rem / 2 ? rem / 2 / prefSum : 1;
                for (int c = 0; c < nc; c++) if (auto[c] && pref[c] >= 0) cwid[c] = pref[c] * k;
                for (int c = 0; c < nc; c++) if (auto[c] && pref[c] < 0) cwid[c] = (rem - prefSum * k) / flex;
            }
            else if (autos > 0)
                for (int c = 0; c < nc; c++) if (auto[c]) cwid[c] = prefSum > 0 ? rem * pref[c] / prefSum : rem / autos;
            double total = cwid.Sum();
            if (total > tw) for (int c = 0; c < nc; c++) cwid[c] *= tw / total;
            return cwid;
        }

        private Box LayTable(RenderTable t, double tw, TextProps tp, double container)
        {
            var b = new Box { W = tw };
            int nr = t.Rows.Count, nc = t.Cols.Count;
            if (nr == 0 || nc == 0) return b;
            TableCell[,] anchor; TextProps[,] props; double[,,] pad;
            Prepare(t, tw, tp, out anchor, out props, out pad);
            var cwid = ColWidths(t, tw, container, tp, anchor, props, pad);
            b.W = Math.Min(tw, cwid.Sum());

            // Cells, then row heights.
            var boxes = new Box[nr, nc];
            var need = new double[nr, nc];
            var rowH = new double[nr];
            for (int r = 0; r < nr; r++) rowH[r] = Unit.Pt(t.Rows[r].Height, 0, tp.Font.Size, 0);
            for (int pass = 0; pass < 2; pass++)
                for (int r = 0; r < nr; r++)
                    for (int c = 0; c < nc; c++)
                    {
                        var cell = anchor[r, c];
                        if (cell == null || (pass == 0) != (cell.SpanRows == 1)) continue;
                        double w = 0;
                        for (int j = c; j < c + cell.SpanCols; j++) w += cwid[j];
                        double inner = Math.Max(1, w - pad[r, c, 0] - pad[r, c, 1]);
                        var ia = cell.Style.ImageAlign;
                        var cb = cell.Image != null
                            ? ImageBox(cell.Image, inner, ia.StretchHorz, ia.KeepAspectRatio, ia.AlignHorz, -1, -1)
                            : cell.RenderObject != null ? Lay(cell.RenderObject, inner, props[r, c]) : new Box();
                        boxes[r, c] = cb;
                        need[r, c] = cb.H + pad[r, c, 2] + pad[r, c, 3];
                        double have = 0;
                        for (int i = r; i < r + cell.SpanRows; i++) have += rowH[i];
                        if (need[r, c] > have) rowH[r + cell.SpanRows - 1] += need[r, c] - have;
                    }
            var colX = new double[nc + 1];
            for (int c = 0; c < nc; c++) colX[c + 1] = colX[c] + cwid[c];
            var rowY = new double[nr + 1];
            for (int r = 0; r < nr; r++) rowY[r + 1] = rowY[r] + rowH[r];
            b.H = rowY[nr];

            var top = new double[nr, nc];
            for (int r = 0; r < nr; r++)
            {
                var row = t.Rows[r];
                for (int c = 0; c < nc; c++)
                {
                    var cell = anchor[r, c];
                    if (cell == null) continue;
                    double x = colX[c], y = rowY[r], w = colX[c + cell.SpanCols] - x, h = rowY[r + cell.SpanRows] - y;
                    var bg = cell.Style.BackColor.A != 0 ? cell.Style.BackColor
                        : row.Style.BackColor.A != 0 ? row.Style.BackColor : t.Cols[c].Style.BackColor;
                    b.Fill(x, y, w, h, bg);
                    double voff = cell.Style.TextAlignVert == AlignVertEnum.Center ? (h - need[r, c]) / 2
                        : cell.Style.TextAlignVert == AlignVertEnum.Bottom ? h - need[r, c] : 0;
                    top[r, c] = y + pad[r, c, 2] + Math.Max(0, voff);
                    b.Add(boxes[r, c], x + pad[r, c, 0], top[r, c], false);
                    b.Frame(x, y, w, h, t.Style.GridLines);
                    b.Frame(x, y, w, h, cell.Style.Borders);
                }
                b.Frame(0, rowY[r], b.W, rowH[r], row.Style.Borders);
                if (r > 0) b.Breaks.Add(rowY[r]);
                if (!row.CanSplit) continue;
                // Inside a row, a break must suit every cell of it.
                for (int c = 0; c < nc; c++)
                {
                    if (anchor[r, c] == null || anchor[r, c].SpanRows != 1) continue;
                    foreach (var br in boxes[r, c].Breaks)
                    {
                        double at = top[r, c] + br;
                        bool ok = true;
                        for (int o = 0; o < nc && ok; o++)
                        {
                            if (o == c || anchor[r, o] == null) continue;
                            var ob = boxes[r, o];
                            ok = top[r, o] + ob.H <= at + Eps || ob.Breaks.Any(x2 => Math.Abs(top[r, o] + x2 - at) < 0.5);
                        }
                        if (ok) b.Breaks.Add(at);
                    }
                }
            }
            return b;
        }
    }
}
