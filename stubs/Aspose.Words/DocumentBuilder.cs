// Stand-in for Aspose.Words DocumentBuilder: a cursor in the document tree that writes text,
// bookmarks, fields, breaks, tables, pictures and HTML at its position. The cursor is always in a
// paragraph; ParagraphFormat is that paragraph's format, and a new paragraph copies the one before.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Aspose.Words.Drawing;
using Aspose.Words.Fields;

namespace Aspose.Words
{
    public class DocumentBuilder
    {
        private Paragraph _paragraph;
        private readonly Font _font;
        private readonly Stack<Font> _fontStack = new Stack<Font>();
        private readonly Stack<TableState> _tables = new Stack<TableState>();

        private class TableState
        {
            public Table Table;
            public Row Row;          // the row being built, Nothing between EndRow and the next InsertCell
            public Paragraph After;  // the paragraph after the table, where the cursor returns
            public CellFormat CellFormat = new CellFormat();
        }

        public DocumentBuilder() : this(new Document()) { }

        public DocumentBuilder(Document doc)
        {
            Document = doc;
            _font = new Font(() => _paragraph.ParagraphFormat.Style.Font);
            MoveToDocumentEnd();
        }

        public Document Document { get; private set; }
        public Paragraph CurrentParagraph { get { return _paragraph; } }
        public Section CurrentSection { get { return (Section)Ancestor(_paragraph, typeof(Section)); } }
        public ParagraphFormat ParagraphFormat { get { return _paragraph.ParagraphFormat; } }
        public Font Font { get { return _font; } }
        public PageSetup PageSetup { get { return CurrentSection.PageSetup; } }

        /// <summary>The format of the cell the cursor is in; outside a cell, the format the next cell takes.</summary>
        public CellFormat CellFormat
        {
            get
            {
                var cell = _paragraph.ParentNode as Cell;
                if (cell != null) return cell.CellFormat;
                return _tables.Count > 0 ? _tables.Peek().CellFormat : new CellFormat();
            }
        }

        private static Node Ancestor(Node n, Type t)
        {
            while (n != null && !t.IsInstanceOfType(n)) n = n.ParentNode;
            return n;
        }

        public void MoveToDocumentEnd()
        {
            Body body = Document.LastSection.Body;
            _paragraph = body.LastChild as Paragraph ?? body.AppendChild(new Paragraph());
        }

        /// <summary>Moves to the start of the current section's header or footer of this type, adding it if missing.</summary>
        public void MoveToHeaderFooter(HeaderFooterType type)
        {
            Section section = CurrentSection;
            HeaderFooter hf = section.HeadersFooters.FirstOrDefault(h => h.HeaderFooterType == type)
                              ?? section.AppendChild(new HeaderFooter(type));
            _paragraph = hf.FirstParagraph ?? hf.AppendChild(new Paragraph());
        }

        public void Write(string text)
        {
            if (string.IsNullOrEmpty(text)) return;
            var run = new Run(text);
            _font.CopyTo(run.Font);
            _paragraph.AppendChild(run);
        }

        public void Writeln(string text)
        {
            Write(text);
            InsertParagraph();
        }

        public void Writeln() { InsertParagraph(); }

        /// <summary>Ends the current paragraph; the cursor moves to a new one after it with the same format.</summary>
        public Paragraph InsertParagraph()
        {
            var p = new Paragraph();
            _paragraph.ParagraphFormat.CopyTo(p.ParagraphFormat);
            CompositeNode parent = _paragraph.ParentNode;
            parent.InsertAt(parent.Kids.IndexOf(_paragraph) + 1, p);
            Paragraph ended = _paragraph;
            _paragraph = p;
            return ended;
        }

        public void InsertBreak(BreakType breakType)
        {
            switch (breakType)
            {
                case BreakType.ParagraphBreak: InsertParagraph(); break;
                case BreakType.LineBreak: Write("\v"); break;
                case BreakType.PageBreak: Write("\f"); break;
                case BreakType.SectionBreakNewPage:
                case BreakType.SectionBreakContinuous:
                case BreakType.SectionBreakEvenPage:
                case BreakType.SectionBreakOddPage:
                case BreakType.SectionBreakNewColumn:
                    // A new section after the current one, with a copy of its page setup; its
                    // headers and footers stay empty, so Word carries on the previous ones.
                    Section current = CurrentSection;
                    var next = new Section { PageSetup = current.PageSetup.Clone() };
                    Document.InsertAt(Document.Kids.IndexOf(current) + 1, next);
                    var p = new Paragraph();
                    _paragraph.ParagraphFormat.CopyTo(p.ParagraphFormat);
                    _paragraph = next.Body.AppendChild(p);
                    break;
                default: Write("\t"); break;
            }
        }

        public BookmarkStart StartBookmark(string bookmarkName)
        {
            return _paragraph.AppendChild(new BookmarkStart(bookmarkName));
        }

        public BookmarkEnd EndBookmark(string bookmarkName)
        {
            return _paragraph.AppendChild(new BookmarkEnd(bookmarkName));
        }

        public void PushFont()
        {
            var saved = new Font(null);
            _font.CopyTo(saved);
            _fontStack.Push(saved);
        }

        public void PopFont()
        {
            if (_fontStack.Count > 0) _fontStack.Pop().CopyTo(_font);
        }

        public Field InsertField(string fieldCode, string fieldValue)
        {
            return _paragraph.AppendChild(new Field(fieldCode, fieldValue));
        }

        public Field InsertField(string fieldCode) { return InsertField(fieldCode, ""); }

        /// <summary>A TOC field with these switches, then a paragraph break. Its entries are empty until Word updates it.</summary>
        public Field InsertTableOfContents(string switches)
        {
            Field f = InsertField("TOC " + switches, "");
            InsertParagraph();
            return f;
        }

        /// <summary>Starts a table before the current paragraph; the cursor returns there at EndTable.</summary>
        public Table StartTable()
        {
            var state = new TableState { Table = new Table(), After = _paragraph };
            CompositeNode parent = _paragraph.ParentNode;
            parent.InsertAt(parent.Kids.IndexOf(_paragraph), state.Table);
            _tables.Push(state);
            return state.Table;
        }

        public Cell InsertCell()
        {
            if (_tables.Count == 0) StartTable();
            TableState state = _tables.Peek();
            if (state.Row == null) state.Row = state.Table.AppendChild(new Row());
            var cell = new Cell { CellFormat = CellFormat.Clone() };
            state.CellFormat = cell.CellFormat;
            state.Row.AppendChild(cell);
            var p = new Paragraph();
            state.After.ParagraphFormat.CopyTo(p.ParagraphFormat);
            _paragraph = cell.AppendChild(p);
            return cell;
        }

        public Row EndRow()
        {
            TableState state = _tables.Peek();
            // A row that got no cell is left out of the table (a table row needs a cell).
            Row row = state.Row ?? new Row();
            state.Row = null;
            state.CellFormat = state.CellFormat.Clone();
            return row;
        }

        public Table EndTable()
        {
            TableState state = _tables.Pop();
            _paragraph = state.After;
            return state.Table;
        }

        public Shape InsertImage(Image image)
        {
            using (var ms = new MemoryStream())
            {
                image.Save(ms, ImageFormat.Png);
                double w = image.Width * 72.0 / (image.HorizontalResolution > 0 ? image.HorizontalResolution : 96);
                double h = image.Height * 72.0 / (image.VerticalResolution > 0 ? image.VerticalResolution : 96);
                var shape = new Shape(ms.ToArray(), w, h) { PixelWidth = image.Width, PixelHeight = image.Height };
                return _paragraph.AppendChild(shape);
            }
        }

        /// <summary>The picture at the size given in points.</summary>
        public Shape InsertImage(Image image, double width, double height)
        {
            Shape shape = InsertImage(image);
            shape.Width = width; shape.Height = height;
            return shape;
        }

        public Shape InsertImage(string fileName)
        {
            using (Image img = Image.FromFile(fileName)) return InsertImage(img);
        }

        public Shape InsertImage(Stream stream)
        {
            using (Image img = Image.FromStream(stream)) return InsertImage(img);
        }

        /// <summary>Inserts HTML (text formatting, paragraphs, headings, lists, tables, pictures) at the cursor.</summary>
        public void InsertHtml(string html)
        {
            new HtmlReader(this).Read(html);
        }
    }
}
