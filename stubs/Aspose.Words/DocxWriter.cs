// Stand-in for Aspose.Words' .docx writer, handing on to DocumentFormat.OpenXml: styles (Normal,
// Heading1-9 and any added), sections (page size, orientation, margins, page numbering, primary
// headers/footers), paragraphs, runs, bookmarks, fields (kept as complex fields with their code and
// result), tables and PNG pictures.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;
using DW = DocumentFormat.OpenXml.Drawing.Wordprocessing;
using A = DocumentFormat.OpenXml.Drawing;
using PIC = DocumentFormat.OpenXml.Drawing.Pictures;

namespace Aspose.Words
{
    internal class DocxWriter
    {
        private readonly Document _doc;
        private readonly Dictionary<string, int> _bookmarkIds = new Dictionary<string, int>();
        private OpenXmlPart _part;
        private uint _pictureId;

        private DocxWriter(Document doc) { _doc = doc; }

        private static string Tw(double points) { return ((int)Math.Round(points * 20)).ToString(); }
        private static string StyleId(string name) { return new string(name.Where(char.IsLetterOrDigit).ToArray()); }

        public static void Write(Document doc, Stream stream)
        {
            using (var ms = new MemoryStream())
            {
                using (var pkg = WordprocessingDocument.Create(ms, WordprocessingDocumentType.Document))
                    new DocxWriter(doc).Build(pkg);
                ms.Position = 0;
                ms.CopyTo(stream);
            }
        }

        private void Build(WordprocessingDocument pkg)
        {
            MainDocumentPart main = pkg.AddMainDocumentPart();
            var stylesPart = main.AddNewPart<StyleDefinitionsPart>();
            stylesPart.Styles = new W.Styles(_doc.Styles.Select(s =>
            {
                var st = new W.Style { Type = W.StyleValues.Paragraph, StyleId = StyleId(s.Name) };
                st.Append(new W.StyleName { Val = s.Name.StartsWith("Heading ") ? s.Name.ToLowerInvariant() : s.Name });
                if (s.Name != "Normal") st.Append(new W.BasedOn { Val = "Normal" });
                if (s.Name.StartsWith("Heading "))
                    st.Append(new W.StyleParagraphProperties(new W.OutlineLevel { Val = int.Parse(s.Name.Substring(8)) - 1 }));
                st.Append(RunProps(s.Font));
                return st;
            }));

            var body = new W.Body();
            var sections = _doc.Sections.ToList();
            for (int i = 0; i < sections.Count; i++)
            {
                _part = main;
                var blocks = Story(sections[i].Body).ToList();
                W.SectionProperties sectPr = SectionProps(main, sections[i]);
                body.Append(blocks);
                if (i < sections.Count - 1)
                {
                    var last = blocks.LastOrDefault() as W.Paragraph;
                    if (last == null) { last = new W.Paragraph(); body.Append(last); }
                    if (last.ParagraphProperties == null) last.PrependChild(new W.ParagraphProperties());
                    last.ParagraphProperties.Append(sectPr);
                }
                else body.Append(sectPr);
            }
            main.Document = new W.Document(body);
        }

        private W.SectionProperties SectionProps(MainDocumentPart main, Section s)
        {
            var sp = new W.SectionProperties();
            foreach (HeaderFooter hf in s.HeadersFooters)
            {
                W.HeaderFooterValues kind = hf.HeaderFooterType == HeaderFooterType.HeaderFirst || hf.HeaderFooterType == HeaderFooterType.FooterFirst ? W.HeaderFooterValues.First
                    : hf.HeaderFooterType == HeaderFooterType.HeaderEven || hf.HeaderFooterType == HeaderFooterType.FooterEven ? W.HeaderFooterValues.Even : W.HeaderFooterValues.Default;
                if (hf.IsHeader)
                {
                    var part = main.AddNewPart<HeaderPart>();
                    _part = part;
                    part.Header = new W.Header(Story(hf));
                    sp.Append(new W.HeaderReference { Type = kind, Id = main.GetIdOfPart(part) });
                }
                else
                {
                    var part = main.AddNewPart<FooterPart>();
                    _part = part;
                    part.Footer = new W.Footer(Story(hf));
                    sp.Append(new W.FooterReference { Type = kind, Id = main.GetIdOfPart(part) });
                }
            }
            PageSetup ps = s.PageSetup;
            sp.Append(new W.PageSize
            {
                Width = UInt32Value.FromUInt32(uint.Parse(Tw(ps.PageWidth))), Height = UInt32Value.FromUInt32(uint.Parse(Tw(ps.PageHeight))),
                Orient = ps.Orientation == Orientation.Landscape ? W.PageOrientationValues.Landscape : W.PageOrientationValues.Portrait
            });
            sp.Append(new W.PageMargin
            {
                Top = int.Parse(Tw(ps.TopMargin)), Bottom = int.Parse(Tw(ps.BottomMargin)),
                Left = UInt32Value.FromUInt32(uint.Parse(Tw(ps.LeftMargin))), Right = UInt32Value.FromUInt32(uint.Parse(Tw(ps.RightMargin))),
                Header = UInt32Value.FromUInt32(uint.Parse(Tw(ps.HeaderDistance))), Footer = UInt32Value.FromUInt32(uint.Parse(Tw(ps.FooterDistance)))
            });
            if (ps.RestartPageNumbering) sp.Append(new W.PageNumberType { Start = ps.PageStartingNumber });
            return sp;
        }

        private IEnumerable<OpenXmlElement> Story(CompositeNode story)
        {
            var list = new List<OpenXmlElement>();
            foreach (Node n in story)
            {
                if (n is Paragraph) list.Add(Paragraph((Paragraph)n));
                else if (n is Table && ((Table)n).FirstRow != null) list.Add(Table((Table)n));
            }
            // A cell, header or footer must end with a paragraph.
            if (!(story is Body) && !(list.LastOrDefault() is W.Paragraph)) list.Add(new W.Paragraph());
            return list;
        }

        private static W.RunProperties RunProps(Font f)
        {
            var rp = new W.RunProperties(new W.RunFonts { Ascii = f.Name, HighAnsi = f.Name, ComplexScript = f.Name });
            if (f.Bold) rp.Append(new W.Bold());
            if (f.Italic) rp.Append(new W.Italic());
            if (f.StrikeThrough) rp.Append(new W.Strike());
            if (!f.Color.IsEmpty) rp.Append(new W.Color { Val = string.Format("{0:X2}{1:X2}{2:X2}", f.Color.R, f.Color.G, f.Color.B) });
            rp.Append(new W.FontSize { Val = ((int)Math.Round(f.Size * 2)).ToString() });
            // Every underline kind other than None is written as a single underline in this stub,
            // whereas Aspose.Words keeps the kind, such as double or dotted, when it saves .docx.
            if (f.Underline != Underline.None) rp.Append(new W.Underline { Val = W.UnderlineValues.Single });
            return rp;
        }

        private W.Paragraph Paragraph(Paragraph p)
        {
            ParagraphFormat pf = p.ParagraphFormat;
            var ppr = new W.ParagraphProperties(new W.ParagraphStyleId { Val = StyleId(pf.Style.Name) });
            ppr.Append(new W.SpacingBetweenLines { Before = Tw(pf.SpaceBefore), After = Tw(pf.SpaceAfter), AfterAutoSpacing = pf.SpaceAfterAuto });
            if (pf.LeftIndent != 0) ppr.Append(new W.Indentation { Left = Tw(pf.LeftIndent) });
            ppr.Append(new W.Justification { Val = new[] { W.JustificationValues.Left, W.JustificationValues.Center, W.JustificationValues.Right, W.JustificationValues.Both }[(int)pf.Alignment] });
            var wp = new W.Paragraph(ppr);
            foreach (Node n in p)
            {
                if (n is Run) wp.Append(Run((Run)n));
                else if (n is BookmarkStart)
                {
                    string name = ((BookmarkStart)n).Name;
                    if (!_bookmarkIds.ContainsKey(name)) _bookmarkIds[name] = _bookmarkIds.Count;
                    wp.Append(new W.BookmarkStart { Name = name, Id = _bookmarkIds[name].ToString() });
                }
                else if (n is BookmarkEnd)
                {
                    int id;
                    if (_bookmarkIds.TryGetValue(((BookmarkEnd)n).Name, out id)) wp.Append(new W.BookmarkEnd { Id = id.ToString() });
                }
                else if (n is Fields.Field)
                {
                    var f = (Fields.Field)n;
                    wp.Append(new W.Run(new W.FieldChar { FieldCharType = W.FieldCharValues.Begin }));
                    wp.Append(new W.Run(new W.FieldCode(" " + f.FieldCode + " ") { Space = SpaceProcessingModeValues.Preserve }));
                    wp.Append(new W.Run(new W.FieldChar { FieldCharType = W.FieldCharValues.Separate }));
                    if (f.Result.Length > 0) wp.Append(new W.Run(new W.Text(f.Result) { Space = SpaceProcessingModeValues.Preserve }));
                    wp.Append(new W.Run(new W.FieldChar { FieldCharType = W.FieldCharValues.End }));
                }
                else if (n is Drawing.Shape) wp.Append(Picture((Drawing.Shape)n));
            }
            return wp;
        }

        private static W.Run Run(Run r)
        {
            var wr = new W.Run(RunProps(r.Font));
            var text = new System.Text.StringBuilder();
            Action flush = () =>
            {
                if (text.Length > 0) wr.Append(new W.Text(text.ToString()) { Space = SpaceProcessingModeValues.Preserve });
                text.Clear();
            };
            foreach (char ch in r.Text)
            {
                if (ch == '\v' || ch == '\n') { flush(); wr.Append(new W.Break()); }
                else if (ch == '\f') { flush(); wr.Append(new W.Break { Type = W.BreakValues.Page }); }
                else if (ch == '\t') { flush(); wr.Append(new W.TabChar()); }
                else if (ch != '\r') text.Append(ch);
            }
            flush();
            return wr;
        }

        private W.Table Table(Table t)
        {
            var border = new Func<W.BorderType>[] { () => new W.TopBorder(), () => new W.LeftBorder(), () => new W.BottomBorder(), () => new W.RightBorder(), () => new W.InsideHorizontalBorder(), () => new W.InsideVerticalBorder() };
            var borders = new W.TableBorders(border.Select(b => { var e = b(); e.Val = W.BorderValues.Single; e.Size = 4; return (OpenXmlElement)e; }));
            Row first = t.FirstRow;
            var tblPr = new W.TableProperties(new W.TableWidth { Type = W.TableWidthUnitValues.Auto, Width = "0" });
            if (first != null && first.RowFormat.LeftIndent != 0)
                tblPr.Append(new W.TableIndentation { Width = int.Parse(Tw(first.RowFormat.LeftIndent)), Type = W.TableWidthUnitValues.Dxa });
            tblPr.Append(borders);
            if (first != null && !first.RowFormat.AllowAutoFit) tblPr.Append(new W.TableLayout { Type = W.TableLayoutValues.Fixed });
            var wt = new W.Table(tblPr);
            var grid = new W.TableGrid();
            if (first != null) foreach (Cell c in first.Cells) grid.Append(new W.GridColumn { Width = Tw(c.CellFormat.Width) });
            wt.Append(grid);
            foreach (Row row in t.Rows)
            {
                var wr = new W.TableRow();
                foreach (Cell c in row.Cells)
                {
                    var tcPr = new W.TableCellProperties(c.CellFormat.Width > 0
                        ? new W.TableCellWidth { Type = W.TableWidthUnitValues.Dxa, Width = Tw(c.CellFormat.Width) }
                        : new W.TableCellWidth { Type = W.TableWidthUnitValues.Auto, Width = "0" });
                    var tc = new W.TableCell(tcPr);
                    tc.Append(Story(c));
                    wr.Append(tc);
                }
                wt.Append(wr);
            }
            return wt;
        }

        private W.Run Picture(Drawing.Shape sh)
        {
            ImagePart img = _part is HeaderPart ? ((HeaderPart)_part).AddImagePart(ImagePartType.Png)
                : _part is FooterPart ? ((FooterPart)_part).AddImagePart(ImagePartType.Png)
                : ((MainDocumentPart)_part).AddImagePart(ImagePartType.Png);
            using (var ms = new MemoryStream(sh.ImageBytes)) img.FeedData(ms);
            string rel = _part.GetIdOfPart(img);
            long cx = (long)(sh.Width * 12700), cy = (long)(sh.Height * 12700);
            uint id = ++_pictureId;
            var inline = new DW.Inline(
                new DW.Extent { Cx = cx, Cy = cy },
                new DW.DocProperties { Id = id, Name = "Picture " + id },
                new A.Graphic(new A.GraphicData(
                    new PIC.Picture(
                        new PIC.NonVisualPictureProperties(new PIC.NonVisualDrawingProperties { Id = id, Name = "image" + id + ".png" }, new PIC.NonVisualPictureDrawingProperties()),
                        new PIC.BlipFill(new A.Blip { Embed = rel }, new A.Stretch(new A.FillRectangle())),
                        new PIC.ShapeProperties(new A.Transform2D(new A.Offset { X = 0, Y = 0 }, new A.Extents { Cx = cx, Cy = cy }),
                            new A.PresetGeometry(new A.AdjustValueList()) { Preset = A.ShapeTypeValues.Rectangle })))
                { Uri = "http://schemas.openxmlformats.org/drawingml/2006/picture" }))
            { DistanceFromTop = 0U, DistanceFromBottom = 0U, DistanceFromLeft = 0U, DistanceFromRight = 0U };
            return new W.Run(new W.Drawing(inline));
        }
    }
}
