// Stand-in for ComponentOne C1Preview: the render objects a document is built of
// (areas, text, paragraphs, images, rich text, tables, table of contents) and the page
// layout changes they carry. They only hold what is set; Layout.cs lays them out.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace C1.C1Preview
{
    public class RenderObjectCollection : Collection<RenderObject>
    {
        private readonly RenderObject _owner;
        internal RenderObjectCollection(RenderObject owner) { _owner = owner; }
        protected override void InsertItem(int index, RenderObject item)
        {
            if (item != null) item.Parent = _owner;
            base.InsertItem(index, item);
        }
    }

    public class RenderObject
    {
        public RenderObject()
        {
            Children = new RenderObjectCollection(this);
            Width = new Unit(); Height = new Unit();
            SplitVertBehavior = SplitBehaviorEnum.SplitIfNeeded;
            SplitHorzBehavior = SplitBehaviorEnum.SplitIfNeeded;
        }
        public RenderObjectCollection Children { get; private set; }
        public RenderObject Parent { get; internal set; }
        public Style Style { get; } = new Style();
        public string Name { get; set; }
        public Unit Width { get; set; }
        public Unit Height { get; set; }
        public Unit X { get; set; }
        public Unit Y { get; set; }
        public BreakEnum BreakBefore { get; set; }
        public StackingRulesEnum Stacking { get; set; }
        public SplitBehaviorEnum SplitHorzBehavior { get; set; }
        public SplitBehaviorEnum SplitVertBehavior { get; set; }
        public LayoutChangeBase LayoutChangeBefore { get; set; }
        public PageNumberingChange PageNumberingChange { get; set; }
    }

    public class RenderArea : RenderObject { }

    public class RenderText : RenderObject
    {
        public RenderText() : this("") { }
        public RenderText(string text) { Text = text; }
        public RenderText(string text, Font font) : this(text) { Style.Font = font; }
        public string Text { get; set; }
    }

    /// <summary>RTF text; laid out as its plain text.</summary>
    public class RenderRichText : RenderObject
    {
        public RenderRichText(string rtf) { Rtf = rtf; }
        public string Rtf { get; set; }
    }

    public class RenderImage : RenderObject
    {
        public RenderImage(Image image) { Image = image; }
        public Image Image { get; set; }
    }

    public abstract class ParagraphObject
    {
        public Style Style { get; } = new Style();
    }

    public class ParagraphText : ParagraphObject
    {
        public ParagraphText(string text) { Text = text; }
        public string Text { get; set; }
    }

    public class ParagraphImage : ParagraphObject
    {
        public ParagraphImage(Image image) { Image = image; }
        public ParagraphImage(Image image, Style style) : this(image) { Copy(style, Style); }
        public Image Image { get; set; }
        internal static void Copy(Style from, Style to)
        {
            if (from == null) return;
            to._fontName = from._fontName; to._fontSize = from._fontSize; to._bold = from._bold;
            to._italic = from._italic; to._underline = from._underline; to._strikeout = from._strikeout;
            to._textColor = from._textColor; to._textPosition = from._textPosition; to.BackColor = from.BackColor;
        }
    }

    public class ParagraphObjectCollection : Collection<ParagraphObject>
    {
        public ParagraphText AddText(string text, Style style)
        {
            var t = new ParagraphText(text);
            ParagraphImage.Copy(style, t.Style);
            Add(t);
            return t;
        }
    }

    /// <summary>Text runs and inline images flowing in lines.</summary>
    public class RenderParagraph : RenderObject
    {
        public ParagraphObjectCollection Content { get; } = new ParagraphObjectCollection();
    }

    public class RenderTocItem
    {
        internal RenderTocItem(string text, RenderObject target, int level) { Text = text; Target = target; Level = level; }
        public string Text { get; private set; }
        public RenderObject Target { get; private set; }
        public int Level { get; private set; }
    }

    /// <summary>Table of contents: one line per item, with the page its target starts on.</summary>
    public class RenderToc : RenderObject
    {
        internal readonly List<RenderTocItem> Items = new List<RenderTocItem>();
        public RenderTocItem AddItem(string text, RenderObject target, int level)
        {
            var item = new RenderTocItem(text, target, level);
            Items.Add(item);
            return item;
        }
    }

    // ---- tables ----

    public class TableCell
    {
        internal TableCell() { SpanCols = 1; SpanRows = 1; }
        public RenderObject RenderObject { get; set; }
        public Image Image { get; set; }
        public Style Style { get; } = new Style();
        public Style CellStyle { get; } = new Style();
        public int SpanCols { get; set; }
        public int SpanRows { get; set; }
        public CellSplitBehaviorEnum VertSplitBehavior { get; set; }
    }

    public class TableCol
    {
        public Unit Width { get; set; } = new Unit();
        public Style Style { get; } = new Style();
        public bool CanSplit { get; set; }
        public TableSizingModeEnum SizingMode { get; set; }
    }

    public class TableRow
    {
        public Unit Height { get; set; } = new Unit();
        public Style Style { get; } = new Style();
        public bool CanSplit { get; set; }
    }

    /// <summary>Rows or columns; reading past the end adds them.</summary>
    public class TableVectorCollection<T> : IEnumerable<T> where T : new()
    {
        private readonly List<T> _items = new List<T>();
        public int Count { get { return _items.Count; } }
        public T this[int index] { get { Grow(index + 1); return _items[index]; } }
        internal void Grow(int count) { while (_items.Count < count) _items.Add(new T()); }
        public IEnumerator<T> GetEnumerator() { return _items.GetEnumerator(); }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return _items.GetEnumerator(); }
    }

    public class TableCellCollection
    {
        private readonly RenderTable _table;
        private readonly Dictionary<long, TableCell> _cells = new Dictionary<long, TableCell>();
        internal TableCellCollection(RenderTable table) { _table = table; }
        public TableCell this[int row, int col]
        {
            get
            {
                _table.Rows.Grow(row + 1); _table.Cols.Grow(col + 1);
                TableCell c;
                long key = ((long)row << 32) | (uint)col;
                if (!_cells.TryGetValue(key, out c)) _cells[key] = c = new TableCell();
                return c;
            }
        }
        internal TableCell Find(int row, int col)
        {
            TableCell c;
            _cells.TryGetValue(((long)row << 32) | (uint)col, out c);
            return c;
        }
    }

    public class RenderTable : RenderObject
    {
        public RenderTable() { Cells = new TableCellCollection(this); }
        public TableCellCollection Cells { get; private set; }
        public TableVectorCollection<TableCol> Cols { get; } = new TableVectorCollection<TableCol>();
        public TableVectorCollection<TableRow> Rows { get; } = new TableVectorCollection<TableRow>();
        public Style CellStyle { get; } = new Style();
        public TableSizingModeEnum ColumnSizingMode { get; set; }
        public TableSizingModeEnum RowSizingMode { get; set; }
    }

    // ---- page layout ----

    public class C1PageSettings
    {
        public bool Landscape { get; set; }
        public Unit LeftMargin { get; set; } = new Unit(1, UnitTypeEnum.Inch);
        public Unit TopMargin { get; set; } = new Unit(1, UnitTypeEnum.Inch);
        public Unit RightMargin { get; set; } = new Unit(1, UnitTypeEnum.Inch);
        public Unit BottomMargin { get; set; } = new Unit(1, UnitTypeEnum.Inch);
    }

    public class PageLayout
    {
        public C1PageSettings PageSettings { get; set; }
        public RenderObject PageHeader { get; set; }
        public RenderObject PageFooter { get; set; }
    }

    public abstract class LayoutChangeBase
    {
        public PageLayout PageLayout { get; set; }
    }

    /// <summary>Starts a new page with its own page layout.</summary>
    public class LayoutChangeNewPage : LayoutChangeBase { }

    public class PageNumberingChange
    {
        public PageNumberingChange(PageNumberingChangeModeEnum mode, int value) { Mode = mode; Value = value; }
        public PageNumberingChangeModeEnum Mode { get; private set; }
        public int Value { get; private set; }
    }
}
