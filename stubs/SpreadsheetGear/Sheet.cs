// Stand-in for SpreadsheetGear, handing on to NPOI: a worksheet over an NPOI sheet, with the cell
// reads and writes, styles, formula shifting and row and column moves that ranges and views use.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS;
using NPOI.SS.Formula;
using NPOI.SS.Formula.Eval;
using NPOI.SS.Formula.PTG;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;
using N = NPOI.SS.UserModel;

namespace SpreadsheetGear
{
    /// <summary>
    /// Wraps an NPOI sheet X: cells are read through Get, ValueAt and FormulaAt and written through
    /// Make, Enter and SetValue, style changes go through SetStyle and the book's style cache, and
    /// row and column moves go through InsertRows, DeleteRows and ShiftColumns, each of which ends
    /// by calling Book.Structure.
    /// </summary>
    internal sealed class Sheet : IWorksheet, IPageSetup
    {
        internal readonly Book Book;
        internal N.ISheet X;
        internal readonly WindowInfo Window;
        /// <summary>The selection a view shows on this sheet (kept here as SpreadsheetGear keeps it with the sheet's window).</summary>
        internal Area Selection;
        /// <summary>Border weights set on edges that have no line yet (see RangeBorder).</summary>
        internal readonly Dictionary<Tuple<int, int, BordersIndex>, BorderWeight> PendingWeights = new Dictionary<Tuple<int, int, BordersIndex>, BorderWeight>();

        internal Sheet(Book book)
        {
            Book = book;
            Window = new WindowInfo(this);
        }

        internal int Index => Book.X.GetSheetIndex(X);

        public string Name
        {
            get { return X.SheetName; }
            set { Book.X.SetSheetName(Index, value); Book.Structure(); }
        }

        public IRange Cells => new Area(this, 0, 0, Book.MaxRow, Book.MaxColumn);
        public IRange Range => Cells;
        public IWorkbook Workbook => Book;
        public IWorksheetWindowInfo WindowInfo => Window;
        public IPageSetup PageSetup => this;

        /// <summary>The box around all cells that hold something; A1 on an empty sheet.</summary>
        public IRange UsedRange
        {
            get
            {
                int r1 = int.MaxValue, r2 = -1, c1 = int.MaxValue, c2 = -1;
                foreach (N.IRow row in X)
                {
                    if (row.FirstCellNum < 0) continue;
                    r1 = Math.Min(r1, row.RowNum); r2 = Math.Max(r2, row.RowNum);
                    c1 = Math.Min(c1, row.FirstCellNum); c2 = Math.Max(c2, row.LastCellNum - 1);
                }
                return r2 < 0 ? new Area(this, 0, 0, 0, 0) : new Area(this, r1, c1, r2, c2);
            }
        }

        internal int LastColumn
        {
            get
            {
                int c = -1;
                foreach (N.IRow row in X) c = Math.Max(c, row.LastCellNum - 1);
                return c;
            }
        }

        public bool ProtectContents
        {
            get { return X.Protect; }
            set { if (value != X.Protect) X.ProtectSheet(value ? "" : null); }
        }

        public void Delete()
        {
            Book.X.RemoveSheetAt(Index);
            Book.Sheets.Remove(this);
            Book.Structure();
        }

        public object EvaluateValue(string formula)
        {
            var wbe = ((BaseFormulaEvaluator)Book.Ev).GetWorkbookEvaluator();
            ValueEval v = wbe.Evaluate(formula, new CellReference(X.SheetName, 0, 0, false, false));
            if (v is RefEval re) v = re.GetInnerValueEval(re.FirstSheetIndex);
            if (v is AreaEval ae) v = ae.GetRelativeValue(0, 0);
            if (v is NumberEval ne) return ne.NumberValue;
            if (v is StringEval se) return se.StringValue;
            if (v is BoolEval be) return be.BooleanValue;
            // An error gives its text here, such as "#DIV/0!", where SpreadsheetGear gives a
            // ValueError value.
            if (v is ErrorEval ee) return ErrorEval.GetText(ee.ErrorCode);
            return null;
        }

        string IPageSetup.PrintArea
        {
            get
            {
                var a = Book.X.GetPrintArea(Index);
                return a == null ? "" : a.Substring(a.LastIndexOf('!') + 1);
            }
            set
            {
                if (string.IsNullOrEmpty(value)) Book.X.RemovePrintArea(Index);
                else Book.X.SetPrintArea(Index, value.Substring(value.LastIndexOf('!') + 1));
            }
        }

        // ---- cells ----

        internal N.ICell Get(int r, int c) { return X.GetRow(r)?.GetCell(c); }

        /// <summary>The cell, created with the style it shows (row or column style) when missing.</summary>
        internal N.ICell Make(int r, int c)
        {
            var row = X.GetRow(r) ?? X.CreateRow(r);
            var cell = row.GetCell(c);
            if (cell == null)
            {
                var st = StyleAt(r, c);
                cell = row.CreateCell(c);
                if (st.Index != 0) cell.CellStyle = st;
            }
            return cell;
        }

        internal N.ICellStyle StyleAt(int r, int c)
        {
            var row = X.GetRow(r);
            var cell = row?.GetCell(c);
            if (cell != null) return cell.CellStyle;
            if (row != null && row.IsFormatted && row.RowStyle != null) return row.RowStyle;
            return X.GetColumnStyle(c) ?? Book.X.GetCellStyleAt(0);
        }

        internal IEnumerable<N.ICell> Existing(int r1, int c1, int r2, int c2)
        {
            var list = new List<N.ICell>();
            for (int r = r1, last = Math.Min(r2, X.LastRowNum); r <= last; r++)
            {
                var row = X.GetRow(r);
                if (row != null) list.AddRange(row.Cells.Where(x => x.ColumnIndex >= c1 && x.ColumnIndex <= c2));
            }
            return list;
        }

        /// <summary>A number (double), text, a Boolean, an error text such as "#DIV/0!", or Nothing.
        /// Formulas are computed; where NPOI cannot compute one, the result stored in the file is used.</summary>
        internal object ValueAt(int r, int c)
        {
            // Error cells give their text in this stub, where SpreadsheetGear's values give a
            // ValueError.
            var cell = Get(r, c);
            if (cell == null) return null;
            var t = cell.CellType;
            if (t == N.CellType.Formula)
            {
                try
                {
                    var v = Book.Ev.Evaluate(cell);
                    if (v == null) return null;
                    switch (v.CellType)
                    {
                        case N.CellType.Numeric: return v.NumberValue;
                        case N.CellType.String: return v.StringValue == "" ? null : v.StringValue;
                        case N.CellType.Boolean: return v.BooleanValue;
                        case N.CellType.Error: return N.FormulaError.ForInt(v.ErrorValue).String;
                        default: return null;
                    }
                }
                catch { t = cell.CachedFormulaResultType; }
            }
            switch (t)
            {
                case N.CellType.Numeric: return cell.NumericCellValue;
                case N.CellType.String: return cell.StringCellValue == "" ? null : cell.StringCellValue;
                case N.CellType.Boolean: return cell.BooleanCellValue;
                case N.CellType.Error: return N.FormulaError.ForInt(cell.ErrorCellValue).String;
                default: return null;
            }
        }

        /// <summary>The value as shown, through the cell's number format.</summary>
        internal string TextAt(int r, int c)
        {
            var v = ValueAt(r, c);
            if (v == null) return "";
            if (v is bool b) return b ? "TRUE" : "FALSE";
            if (v is double d)
            {
                var st = StyleAt(r, c);
                try { return Book.Fmt.FormatRawCellContents(d, st.DataFormat, st.GetDataFormatString() ?? "General"); }
                catch { return d.ToString(Book.Set.Culture); }
            }
            return (string)v;
        }

        /// <summary>What the user would type: "=..." for a formula, else the constant.</summary>
        internal string FormulaAt(int r, int c)
        {
            var cell = Get(r, c);
            if (cell == null) return "";
            switch (cell.CellType)
            {
                case N.CellType.Formula: return "=" + cell.CellFormula;
                case N.CellType.Numeric: return cell.NumericCellValue.ToString(Book.Set.Culture);
                case N.CellType.String: return cell.StringCellValue;
                case N.CellType.Boolean: return cell.BooleanCellValue ? "TRUE" : "FALSE";
                case N.CellType.Error: return N.FormulaError.ForInt(cell.ErrorCellValue).String;
                default: return "";
            }
        }

        /// <summary>Enters text as typed: "=..." is a formula (an invalid one throws), numbers,
        /// percentages and TRUE/FALSE are read in the set's culture, the rest is text.</summary>
        internal void Enter(int r, int c, string text)
        {
            if (string.IsNullOrEmpty(text)) { ClearAt(r, c, true, false); return; }
            if (text.Length > 1 && text[0] == '=')
            {
                var cell = Make(r, c);
                cell.SetCellFormula(text.Substring(1));
                Book.Touch();
                return;
            }
            var styles = NumberStyles.Number | NumberStyles.AllowExponent | NumberStyles.AllowCurrencySymbol;
            var t = text.Trim();
            if (double.TryParse(t, styles, Book.Set.Culture, out double d)) SetValue(r, c, d);
            else if (t.EndsWith("%") && double.TryParse(t.TrimEnd('%'), styles, Book.Set.Culture, out d)) SetValue(r, c, d / 100);
            else if (bool.TryParse(t, out bool b)) SetValue(r, c, b);
            else SetValue(r, c, text.StartsWith("'") ? text.Substring(1) : text);
        }

        internal void SetValue(int r, int c, object v)
        {
            if (v == null || v is DBNull || (v is string e && e.Length == 0)) { ClearAt(r, c, true, false); return; }
            var cell = Make(r, c);
            if (cell.CellType == N.CellType.Formula) cell.RemoveFormula();
            if (v is string s) cell.SetCellValue(s);
            else if (v is bool b) cell.SetCellValue(b);
            else if (v is DateTime dt) cell.SetCellValue(dt.ToOADate());
            else if (v is IConvertible && !(v is char)) cell.SetCellValue(Convert.ToDouble(v, CultureInfo.InvariantCulture));
            else cell.SetCellValue(v.ToString());
            Book.Touch();
        }

        internal void ClearAt(int r, int c, bool contents, bool formats)
        {
            var row = X.GetRow(r);
            var cell = row?.GetCell(c);
            if (cell == null) return;
            if (contents && formats) row.RemoveCell(cell);
            else if (contents) { if (cell.CellType == N.CellType.Formula) cell.RemoveFormula(); cell.SetBlank(); }
            else cell.CellStyle = Book.X.GetCellStyleAt(0);
            Book.Touch();
        }

        /// <summary>Changes one style property of a cell through NPOI's CellUtil (which reuses a
        /// matching style); the outcome is remembered per (style, property, value).</summary>
        internal void SetStyle(int r, int c, string property, object value)
        {
            var cell = Make(r, c);
            string key = cell.CellStyle.Index + "|" + property + "|" + value;
            if (Book.StyleCache.TryGetValue(key, out short idx)) cell.CellStyle = Book.X.GetCellStyleAt(idx);
            else
            {
                CellUtil.SetCellStyleProperty(cell, property, value);
                Book.StyleCache[key] = cell.CellStyle.Index;
            }
            Book.Touch();
        }

        internal N.IFont FontAt(int r, int c) { return StyleAt(r, c).GetFont(Book.X); }

        internal void SetFont(int r, int c, string name, double? size, bool? bold, bool? italic, Color? color)
        {
            var f = FontAt(r, c);
            string nm = name ?? f.FontName;
            short h = size.HasValue ? (short)Math.Round(size.Value * 20) : (short)f.FontHeight;
            bool b = bold ?? f.IsBold, i = italic ?? f.IsItalic;
            short col = color.HasValue ? IndexOf(color.Value) : f.Color;
            if (nm == f.FontName && h == f.FontHeight && b == f.IsBold && i == f.IsItalic && col == f.Color) return;
            var nf = Book.X.FindFont(b, col, h, nm, i, f.IsStrikeout, f.TypeOffset, f.Underline);
            if (nf == null)
            {
                nf = Book.X.CreateFont();
                nf.FontName = nm; nf.FontHeight = h; nf.IsBold = b; nf.IsItalic = i; nf.Color = col;
                nf.IsStrikeout = f.IsStrikeout; nf.TypeOffset = f.TypeOffset; nf.Underline = f.Underline;
            }
            SetStyle(r, c, CellUtil.FONT, (int)nf.Index);
        }

        internal Color FontColor(N.IFont f)
        {
            if (f is XSSFFont xf && xf.GetXSSFColor()?.RGB is byte[] rgb) return Color.FromArgb(rgb[0], rgb[1], rgb[2]);
            return IndexColor(f.Color, Color.FromArgb(0, 0, 0));
        }

        internal Color FillColor(int r, int c)
        {
            var st = StyleAt(r, c);
            if (st.FillPattern == N.FillPattern.NoFill) return Color.Transparent;
            if (st.FillForegroundColorColor is XSSFColor xc && xc.RGB is byte[] rgb) return Color.FromArgb(rgb[0], rgb[1], rgb[2]);
            return IndexColor(st.FillForegroundColor, Color.FromArgb(255, 255, 255));
        }

        internal void SetFill(int r, int c, Color color)
        {
            if (color.A == 0)
            {
                if (StyleAt(r, c).FillPattern != N.FillPattern.NoFill) SetStyle(r, c, CellUtil.FILL_PATTERN, N.FillPattern.NoFill);
                return;
            }
            if (FillColor(r, c).ToArgb() == color.ToArgb()) return;
            SetStyle(r, c, CellUtil.FILL_PATTERN, N.FillPattern.SolidForeground);
            SetStyle(r, c, CellUtil.FILL_FOREGROUND_COLOR, IndexOf(color));
        }

        /// <summary>A palette colour; 64 and 0x7FFF are "automatic" and give the default.</summary>
        internal Color IndexColor(short idx, Color dflt)
        {
            if (idx == 64 || idx == 0x7FFF) return dflt;
            byte[] rgb = null;
            if (Book.X is HSSFWorkbook h) rgb = h.GetCustomPalette().GetColor(idx)?.RGB;
            else if (HSSFColor.GetIndexHash().TryGetValue(idx, out var hc)) rgb = hc.RGB;
            return rgb == null ? dflt : Color.FromArgb(rgb[0], rgb[1], rgb[2]);
        }

        /// <summary>The nearest palette colour (workbooks hold palette colours here).</summary>
        internal short IndexOf(Color c)
        {
            if (Book.X is HSSFWorkbook h)
            {
                var p = h.GetCustomPalette();
                return (p.FindColor(c.R, c.G, c.B) ?? p.FindSimilarColor(c.R, c.G, c.B)).Indexed;
            }
            return (short)HSSFColor.GetIndexHash().Where(kv => kv.Key >= 8 && kv.Key < 64)
                .OrderBy(kv => Sq(kv.Value.RGB[0] - c.R) + Sq(kv.Value.RGB[1] - c.G) + Sq(kv.Value.RGB[2] - c.B)).First().Key;
        }

        private static int Sq(int x) { return x * x; }

        // ---- formulas and moves ----

        /// <summary>A formula as it reads when copied by (dr, dc): relative references move, and
        /// those that leave the sheet become #REF!.</summary>
        internal string Offset(string formula, int row, int dr, int dc)
        {
            var ptgs = FormulaParser.Parse(formula, Book.ParseWb, FormulaType.Cell, Index, row);
            int maxR = Book.MaxRow, maxC = Book.MaxColumn;
            for (int i = 0; i < ptgs.Length; i++)
            {
                if (ptgs[i] is AreaPtgBase a)
                {
                    bool wholeCols = a.FirstRow == 0 && a.LastRow >= maxR, wholeRows = a.FirstColumn == 0 && a.LastColumn >= maxC;
                    int fr = a.FirstRow, lr = a.LastRow, fc = a.FirstColumn, lc = a.LastColumn;
                    if (!wholeCols) { if (a.IsFirstRowRelative) fr += dr; if (a.IsLastRowRelative) lr += dr; }
                    if (!wholeRows) { if (a.IsFirstColRelative) fc += dc; if (a.IsLastColRelative) lc += dc; }
                    if (fr < 0 || fc < 0 || lr > maxR || lc > maxC) ptgs[i] = ErrPtg.REF_INVALID;
                    else { a.FirstRow = fr; a.LastRow = lr; a.FirstColumn = fc; a.LastColumn = lc; }
                }
                else if (ptgs[i] is RefPtgBase p)
                {
                    int r = p.Row + (p.IsRowRelative ? dr : 0), c = p.Column + (p.IsColRelative ? dc : 0);
                    if (r < 0 || c < 0 || r > maxR || c > maxC) ptgs[i] = ErrPtg.REF_INVALID;
                    else { p.Row = r; p.Column = c; }
                }
            }
            return FormulaRenderer.ToFormulaString((IFormulaRenderingWorkbook)Book.ParseWb, ptgs);
        }

        /// <summary>Copies one cell's contents and/or format, moving relative references. From another
        /// workbook (Clip's copy of the destination's), the format is the destination's style of that index.</summary>
        internal void CopyCell(int sr, int sc, Sheet dest, int dr, int dc, PasteType type)
        {
            var src = Get(sr, sc);
            if (type == PasteType.All || type == PasteType.Formats)
            {
                var st = StyleAt(sr, sc);
                if (src != null || dest.Get(dr, dc) != null || st.Index != 0) dest.Make(dr, dc).CellStyle = dest.Book == Book ? st : dest.Book.X.GetCellStyleAt(st.Index);
            }
            if (type == PasteType.Formats) { Book.Touch(); return; }
            if (src == null || src.CellType == N.CellType.Blank) dest.ClearAt(dr, dc, true, false);
            else if (src.CellType == N.CellType.Formula && type != PasteType.Values)
                dest.Enter(dr, dc, "=" + Offset(src.CellFormula, sr, dr - sr, dc - sc));
            else dest.SetValue(dr, dc, ValueAt(sr, sc));
        }

        /// <summary>Inserts n empty rows at r; NPOI moves the rows below and adjusts formulas and names.</summary>
        internal void InsertRows(int r, int n)
        {
            if (r <= X.LastRowNum && X.PhysicalNumberOfRows > 0) X.ShiftRows(r, X.LastRowNum, n, true, false);
            Book.Structure();
        }

        internal void DeleteRows(int r1, int r2)
        {
            for (int r = r1, last = Math.Min(r2, X.LastRowNum); r <= last; r++)
            {
                var row = X.GetRow(r);
                if (row != null) X.RemoveRow(row);
            }
            if (r2 + 1 <= X.LastRowNum) X.ShiftRows(r2 + 1, X.LastRowNum, -(r2 - r1 + 1), true, false);
            Book.Structure();
        }

        /// <summary>Moves the columns from 'from' on by n: n &gt; 0 inserts n empty columns at
        /// 'from', n &lt; 0 deletes the -n columns before 'from'. References in every sheet and name
        /// follow (NPOI's FormulaShifter); references to deleted columns become #REF!.</summary>
        internal void ShiftColumns(int from, int n)
        {
            int last = LastColumn;
            if (n < 0) foreach (var cell in Existing(0, from + n, Book.MaxRow, from - 1)) cell.Row.RemoveCell(cell);
            if (last >= from)
            {
                var version = Book.IsXls ? SpreadsheetVersion.EXCEL97 : SpreadsheetVersion.EXCEL2007;
                var shifter = FormulaShifter.CreateForColumnShift(Book.ParseWb.GetExternalSheetIndex(X.SheetName), X.SheetName, from, last, n, version);
                Book.AdjustFormulas(shifter);
                foreach (N.IRow row in X)
                {
                    var cells = row.Cells.Where(x => x.ColumnIndex >= from).OrderBy(x => n > 0 ? -x.ColumnIndex : x.ColumnIndex).ToList();
                    foreach (var cell in cells) MoveCell(row, cell, cell.ColumnIndex + n);
                }
                for (int i = 0; i <= last - from; i++)
                {
                    int c = n > 0 ? last - i : from + i;
                    X.SetColumnWidth(c + n, X.GetColumnWidth(c));
                    X.SetColumnHidden(c + n, X.IsColumnHidden(c));
                }
                for (int c = n > 0 ? from : last + n + 1, end = n > 0 ? from + n - 1 : last; c <= end; c++)
                {
                    X.SetColumnWidth(c, X.DefaultColumnWidth * 256);
                    X.SetColumnHidden(c, false);
                }
            }
            Book.Structure();
        }

        private static void MoveCell(N.IRow row, N.ICell cell, int col)
        {
            var old = row.GetCell(col);
            if (old != null) row.RemoveCell(old);
            var dst = row.CreateCell(col);
            dst.CellStyle = cell.CellStyle;
            switch (cell.CellType)
            {
                case N.CellType.Formula: dst.SetCellFormula(cell.CellFormula); break;
                case N.CellType.Numeric: dst.SetCellValue(cell.NumericCellValue); break;
                case N.CellType.String: dst.SetCellValue(cell.StringCellValue); break;
                case N.CellType.Boolean: dst.SetCellValue(cell.BooleanCellValue); break;
                case N.CellType.Error: dst.SetCellErrorValue(cell.ErrorCellValue); break;
            }
            row.RemoveCell(cell);
        }
    }

    internal sealed class WindowInfo : IWorksheetWindowInfo, IPanes, IPane
    {
        private readonly Sheet _sheet;

        internal WindowInfo(Sheet sheet) { _sheet = sheet; }

        /// <summary>
        /// FreezePanes, ScrollRow, ScrollColumn, SplitRows and SplitColumns exist only on this
        /// object: nothing is written to the NPOI sheet, so they are lost when the book is saved
        /// and loaded again, unlike SpreadsheetGear, which keeps them in the workbook.
        /// </summary>
        public bool FreezePanes { get; set; }
        public int ScrollRow { get; set; }
        public int ScrollColumn { get; set; }
        public int SplitRows { get; set; }
        public int SplitColumns { get; set; }

        public bool DisplayGridlines
        {
            get { return _sheet.X.DisplayGridlines; }
            set { _sheet.X.DisplayGridlines = value; _sheet.Book.Set.Touch(); }
        }

        public bool DisplayHeadings
        {
            get { return _sheet.X.DisplayRowColHeadings; }
            set { _sheet.X.DisplayRowColHeadings = value; _sheet.Book.Set.Touch(); }
        }

        // The views here show a single pane; its scroll position is the window's.
        public IPane ActivePane => this;
        public IPanes Panes => this;
        public IPane this[int index] => index == 0 ? this : throw new ArgumentOutOfRangeException(nameof(index));
        public int Index => 0;
    }
}
