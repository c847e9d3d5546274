// Stand-in for Aspose.Words: the document tree. A Document holds Sections; a Section a Body and
// its headers/footers; those stories (and table cells) hold Paragraphs and Tables; a Paragraph
// holds inline nodes (Run, BookmarkStart/End, Field, Drawing.Shape). Line and page breaks are
// runs holding "\v" and "\f", as in the real library.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Aspose.Words.Drawing;

namespace Aspose.Words
{
    public abstract class Node
    {
        public CompositeNode ParentNode { get; internal set; }

        public Node PreviousSibling { get { return Sibling(-1); } }
        public Node NextSibling { get { return Sibling(1); } }

        private Node Sibling(int step)
        {
            if (ParentNode == null) return null;
            int i = ParentNode.Kids.IndexOf(this) + step;
            return i >= 0 && i < ParentNode.Kids.Count ? ParentNode.Kids[i] : null;
        }

        public Document Document
        {
            // A node that has not yet been put under a Document gives null here. In Aspose.Words
            // each node belongs to the document it was created for, and Document returns that
            // document even before insertion.
            get { Node n = this; while (n.ParentNode != null) n = n.ParentNode; return n as Document; }
        }
        public virtual string GetText() { return ""; }
    }

    public abstract class CompositeNode : Node, IEnumerable<Node>
    {
        internal readonly List<Node> Kids = new List<Node>();

        public NodeCollection<Node> ChildNodes { get { return new NodeCollection<Node>(this); } }
        public Node FirstChild { get { return Kids.Count > 0 ? Kids[0] : null; } }
        public Node LastChild { get { return Kids.Count > 0 ? Kids[Kids.Count - 1] : null; } }

        public T AppendChild<T>(T node) where T : Node { return InsertAt(Kids.Count, node); }

        internal T InsertAt<T>(int index, T node) where T : Node
        {
            node.ParentNode = this;
            Kids.Insert(index, node);
            return node;
        }

        /// <summary>All nodes of type T below this one, in document order.</summary>
        internal IEnumerable<T> Descendants<T>() where T : Node
        {
            foreach (Node n in Kids)
            {
                if (n is T) yield return (T)n;
                var c = n as CompositeNode;
                if (c != null) foreach (T d in c.Descendants<T>()) yield return d;
            }
        }

        public override string GetText() { return string.Concat(Kids.Select(k => k.GetText())); }
        public IEnumerator<Node> GetEnumerator() { return Kids.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The children of a node that are of type T.</summary>
    public class NodeCollection<T> : IEnumerable<T> where T : Node
    {
        private readonly CompositeNode _parent;
        internal NodeCollection(CompositeNode parent) { _parent = parent; }
        private List<T> Items { get { return _parent.Kids.OfType<T>().ToList(); } }
        public int Count { get { return Items.Count; } }
        public T this[int index] { get { return Items[index]; } }
        public IEnumerator<T> GetEnumerator() { return Items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Document : CompositeNode
    {
        public Document()
        {
            Styles = new StyleCollection(this);
            var section = AppendChild(new Section());
            section.Body.AppendChild(new Paragraph());
        }

        public StyleCollection Styles { get; private set; }
        public NodeCollection<Section> Sections { get { return new NodeCollection<Section>(this); } }
        public Section FirstSection { get { return (Section)FirstChild; } }
        public Section LastSection { get { return (Section)LastChild; } }
        public Range Range { get { return new Range(this); } }

        /// <summary>The format follows the file's extension (.docx, .rtf; anything else is .doc).</summary>
        public void Save(string fileName)
        {
            string ext = Path.GetExtension(fileName).ToLowerInvariant();
            Save(fileName, ext == ".docx" ? SaveFormat.Docx : ext == ".rtf" ? SaveFormat.Rtf : SaveFormat.Doc);
        }

        public void Save(string fileName, SaveFormat format)
        {
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)) Save(fs, format);
        }

        /// <summary>.docx through DocumentFormat.OpenXml; .doc and .rtf are written as RTF, which Word opens
        /// under either name.</summary>
        public void Save(Stream stream, SaveFormat format)
        {
            if (format == SaveFormat.Docx)
                DocxWriter.Write(this, stream);
            else
            {
                byte[] rtf = Encoding.ASCII.GetBytes(RtfWriter.Write(this));
                stream.Write(rtf, 0, rtf.Length);
            }
        }
    }

    public class Section : CompositeNode
    {
        public Section()
        {
            PageSetup = new PageSetup();
            AppendChild(new Body());
        }
        public PageSetup PageSetup { get; internal set; }
        public Body Body { get { return Kids.OfType<Body>().First(); } }
        public NodeCollection<HeaderFooter> HeadersFooters { get { return new NodeCollection<HeaderFooter>(this); } }
    }

    /// <summary>A run of block nodes: a body, a header/footer or a table cell.</summary>
    public abstract class Story : CompositeNode
    {
        public NodeCollection<Paragraph> Paragraphs { get { return new NodeCollection<Paragraph>(this); } }
        public NodeCollection<Table> Tables { get { return new NodeCollection<Table>(this); } }
        public Paragraph FirstParagraph { get { return Kids.OfType<Paragraph>().FirstOrDefault(); } }
        public Paragraph LastParagraph { get { return Kids.OfType<Paragraph>().LastOrDefault(); } }
    }

    public class Body : Story { }

    public class HeaderFooter : Story
    {
        public HeaderFooter(HeaderFooterType type) { HeaderFooterType = type; }
        public HeaderFooterType HeaderFooterType { get; private set; }
        public bool IsHeader { get { return HeaderFooterType == HeaderFooterType.HeaderPrimary || HeaderFooterType == HeaderFooterType.HeaderFirst || HeaderFooterType == HeaderFooterType.HeaderEven; } }
    }

    public class Paragraph : CompositeNode
    {
        public Paragraph() { ParagraphFormat = new ParagraphFormat(this); }
        public ParagraphFormat ParagraphFormat { get; private set; }
        public NodeCollection<Run> Runs { get { return new NodeCollection<Run>(this); } }
        public bool IsInCell { get { return ParentNode is Cell; } }
        public override string GetText() { return base.GetText() + (IsInCell && NextSibling == null ? "\a" : "\r"); }
    }

    public class Run : Node
    {
        /// <summary>
        /// This stub ignores the document argument; in Aspose.Words it sets the run's owner
        /// document.
        /// </summary>
        public Run(Document doc, string text) : this(text) { }
        internal Run(string text)
        {
            Text = text;
            Font = new Font(() => { var p = ParentNode as Paragraph; return p != null && p.Document != null ? p.ParagraphFormat.Style.Font : null; });
        }
        public string Text { get; set; }
        public Font Font { get; private set; }
        public override string GetText() { return Text; }
    }

    public class BookmarkStart : Node
    {
        internal BookmarkStart(string name) { Name = name; }
        public string Name { get; set; }
    }

    public class BookmarkEnd : Node
    {
        internal BookmarkEnd(string name) { Name = name; }
        public string Name { get; set; }
    }

    public class Bookmark
    {
        internal Bookmark(BookmarkStart start, BookmarkEnd end) { BookmarkStart = start; BookmarkEnd = end; }
        public string Name { get { return BookmarkStart.Name; } }
        public BookmarkStart BookmarkStart { get; private set; }
        public BookmarkEnd BookmarkEnd { get; private set; }
    }

    public class BookmarkCollection : IEnumerable<Bookmark>
    {
        private readonly List<Bookmark> _items;
        internal BookmarkCollection(Document doc)
        {
            var ends = doc.Descendants<BookmarkEnd>().ToList();
            _items = doc.Descendants<BookmarkStart>()
                .Select(s => new Bookmark(s, ends.FirstOrDefault(e => e.Name == s.Name))).ToList();
        }
        public int Count { get { return _items.Count; } }
        public Bookmark this[int index] { get { return _items[index]; } }
        /// <summary>Nothing when no bookmark has this name (case-insensitive, as in Word).</summary>
        public Bookmark this[string name] { get { return _items.Find(b => string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)); } }
        public IEnumerator<Bookmark> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class Range
    {
        private readonly Document _doc;
        internal Range(Document doc) { _doc = doc; }
        public BookmarkCollection Bookmarks { get { return new BookmarkCollection(_doc); } }
        public string Text { get { return _doc.GetText(); } }
    }

    public class Table : CompositeNode
    {
        public NodeCollection<Row> Rows { get { return new NodeCollection<Row>(this); } }
        public Row FirstRow { get { return (Row)FirstChild; } }
        public Row LastRow { get { return (Row)LastChild; } }
    }

    public class Row : CompositeNode
    {
        public Row() { RowFormat = new RowFormat(); }
        public RowFormat RowFormat { get; private set; }
        /// <summary>
        /// Row keeps the base GetText, so a row's text ends with no row-end "\a" after its cells,
        /// unlike Aspose.Words, where each row ends with one.
        /// </summary>
        public NodeCollection<Cell> Cells { get { return new NodeCollection<Cell>(this); } }
    }

    public class Cell : Story
    {
        public Cell() { CellFormat = new CellFormat(); }
        public CellFormat CellFormat { get; internal set; }
    }
}

namespace Aspose.Words.Fields
{
    /// <summary>A field kept whole in its paragraph: its code (e.g. "PAGE", "TOC \o ...") and its last
    /// result, which Word recomputes when it updates fields.</summary>
    public class Field : Node
    {
        internal Field(string code, string result) { FieldCode = code; Result = result ?? ""; }
        public string FieldCode { get; private set; }
        public string Result { get; set; }
        /// <summary>
        /// In Aspose.Words, Field is not a node: a field is made of FieldStart, FieldSeparator and
        /// FieldEnd nodes, and its text carries the code between field control characters. Here the
        /// field is a single node, and its text is the result alone.
        /// </summary>
        public override string GetText() { return Result; }
    }
}

namespace Aspose.Words.Drawing
{
    /// <summary>An inline picture: its image as PNG bytes and its size in points.</summary>
    public class Shape : Node
    {
        internal Shape(byte[] png, double width, double height) { ImageBytes = png; Width = width; Height = height; }
        internal byte[] ImageBytes { get; private set; }
        internal int PixelWidth, PixelHeight;
        public double Width { get; set; }
        public double Height { get; set; }
    }
}
