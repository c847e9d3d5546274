// Stand-in for SpreadsheetGear, handing on to NPOI: IRange, one rectangular area of a worksheet
// (a range here always has one area), with its font, fill and borders, and A1 address parsing.
// Setting a format on whole rows or columns touches only the cells up to the used extent.
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using NPOI.SS.Util;
using N = NPOI.SS.UserModel;

namespace SpreadsheetGear
{
    /// <summary>
    /// Holds one rectangular block of a worksheet, from (R1, C1) to (R2, C2), zero-based and
    /// inclusive, and hands its reads and writes to Sheet; RangeFont, RangeInterior and RangeBorder
    /// read the top-left cell and write every cell through Area.ForEach, and Address turns A1 text
    /// into indexes and back. In this stub a range never holds more than one area, unlike
    /// SpreadsheetGear, where a range such as "A1,C3" can hold several.
    /// </summary>
    internal sealed class Area : IRange
    {
        private enum Mode { Cells, Rows, Columns }

        internal readonly Sheet S;
        internal readonly int R1, C1, R2, C2;
        private readonly Mode _mode;

        internal Area(Sheet sheet, int r1, int c1, int r2, int c2) : this(sheet, r1, c1, r2, c2, Mode.Cells) { }

        private Area(Sheet sheet, int r1, int c1, int r2, int c2, Mode mode)
        {
            S = sheet;
            R1 = Math.Min(r1, r2); R2 = Math.Max(r1, r2); C1 = Math.Min(c1, c2); C2 = Math.Max(c1, c2);
            if (R1 < 0 || C1 < 0 || R2 > sheet.Book.MaxRow || C2 > sheet.Book.MaxColumn) throw new ArgumentOutOfRangeException("range", "The range lies outside the worksheet.");
            _mode = mode;
        }

        private Book B => S.Book;
        private bool WholeColumns => R1 == 0 && R2 == B.MaxRow;
        private bool WholeRows => C1 == 0 && C2 == B.MaxColumn;

        public IRange this[int row, int column] => this[row, column, row, column];
        public IRange this[int row1, int column1, int row2, int column2] => new Area(S, R1 + row1, C1 + column1, R1 + row2, C1 + column2);

        public IRange this[string address]
        {
            get
            {
                if (!SpreadsheetGear.Address.TryParse(address, B.MaxRow, B.MaxColumn, out int r1, out int c1, out int r2, out int c2))
                    throw new ArgumentException("Not a valid address: " + address);
                bool rows = c1 == 0 && c2 == B.MaxColumn, cols = r1 == 0 && r2 == B.MaxRow;
                return new Area(S, cols ? r1 : R1 + r1, rows ? c1 : C1 + c1, cols ? r2 : R1 + r2, rows ? c2 : C1 + c2);
            }
        }

        public IRange Cells => new Area(S, R1, C1, R2, C2, Mode.Cells);
        public IRange Rows => new Area(S, R1, C1, R2, C2, Mode.Rows);
        public IRange Columns => new Area(S, R1, C1, R2, C2, Mode.Columns);
        public IRange EntireRow => new Area(S, R1, 0, R2, B.MaxColumn);
        public IRange EntireColumn => new Area(S, 0, C1, B.MaxRow, C2);
        public IRange Range => Cells;
        public int Row => R1;
        public int Column => C1;
        public int RowCount => R2 - R1 + 1;
        public int ColumnCount => C2 - C1 + 1;
        public int Count => _mode == Mode.Rows ? RowCount : _mode == Mode.Columns ? ColumnCount : RowCount * ColumnCount;
        public int AreaCount => 1;
        public IWorksheet Worksheet => S;
        public IWorkbookSet WorkbookSet => B.Set;

        public IEnumerator GetEnumerator()
        {
            if (_mode == Mode.Rows) for (int r = R1; r <= R2; r++) yield return new Area(S, r, C1, r, C2);
            else if (_mode == Mode.Columns) for (int c = C1; c <= C2; c++) yield return new Area(S, R1, c, R2, c);
            else for (int r = R1; r <= R2; r++) for (int c = C1; c <= C2; c++) yield return new Area(S, r, c, r, c);
        }

        /// <summary>Every cell, but for whole rows or columns only up to the used extent.</summary>
        internal void ForEach(Action<int, int> action)
        {
            int r2 = WholeColumns ? Math.Min(R2, S.X.LastRowNum) : R2;
            int c2 = WholeRows ? Math.Min(C2, Math.Max(S.LastColumn, C1)) : C2;
            for (int r = R1; r <= r2; r++) for (int c = C1; c <= c2; c++) action(r, c);
        }

        /// <summary>True when the property reads the same in every cell.</summary>
        internal bool Uniform<T>(Func<int, int, T> read)
        {
            T first = read(R1, C1);
            bool same = true;
            ForEach((r, c) => { if (same && !Equals(read(r, c), first)) same = false; });
            return same;
        }

        /// <summary>
        /// Reading gives only the top-left cell's value, even for a range of many cells, whereas
        /// SpreadsheetGear gives an object[,] of all the values.
        /// </summary>
        public object Value
        {
            get { return S.ValueAt(R1, C1); }
            // Text other than a formula is taken as the user would type it: "1200" is the number.
            set { ForEach((r, c) => { if (value is string t && !t.StartsWith("=")) S.Enter(r, c, t); else S.SetValue(r, c, value); }); }
        }

        /// <summary>Setting a formula on several cells enters it in each, relative references moved.</summary>
        public string Formula
        {
            get { return S.FormulaAt(R1, C1); }
            set
            {
                ForEach((r, c) => S.Enter(r, c, value != null && value.Length > 1 && value[0] == '=' && (r != R1 || c != C1)
                    ? "=" + S.Offset(value.Substring(1), R1, r - R1, c - C1) : value));
            }
        }

        public string Text => S.TextAt(R1, C1);

        public bool HasFormula
        {
            get
            {
                bool all = true;
                ForEach((r, c) => { if (all && S.Get(r, c)?.CellType != N.CellType.Formula) all = false; });
                return all;
            }
        }

        public bool Locked
        {
            get { return S.StyleAt(R1, C1).IsLocked; }
            set { ForEach((r, c) => { if (S.StyleAt(r, c).IsLocked != value) S.SetStyle(r, c, CellUtil.LOCKED, value); }); }
        }

        /// <summary>Whole columns hide columns; anything else hides its rows.</summary>
        public bool Hidden
        {
            get
            {
                if (WholeColumns) return Enumerable.Range(C1, ColumnCount).All(c => S.X.IsColumnHidden(c));
                return Enumerable.Range(R1, RowCount).All(r => S.X.GetRow(r)?.ZeroHeight == true);
            }
            set
            {
                if (WholeColumns) for (int c = C1; c <= C2; c++) S.X.SetColumnHidden(c, value);
                else for (int r = R1; r <= R2; r++)
                    {
                        var row = S.X.GetRow(r);
                        if (row == null && !value) continue;
                        (row ?? S.X.CreateRow(r)).ZeroHeight = value;
                    }
                B.Touch();
            }
        }

        public string NumberFormat
        {
            get { return S.StyleAt(R1, C1).GetDataFormatString() ?? "General"; }
            set
            {
                short fmt = B.X.CreateDataFormat().GetFormat(value);
                ForEach((r, c) => { if (S.StyleAt(r, c).DataFormat != fmt) S.SetStyle(r, c, CellUtil.DATA_FORMAT, fmt); });
            }
        }

        public bool NumberFormatDefined => Uniform((r, c) => S.StyleAt(r, c).DataFormat);

        public NumberFormatType NumberFormatType
        {
            get
            {
                string f = Regex.Replace(NumberFormat.Split(';')[0], "\"[^\"]*\"|\\[Red\\]", "", RegexOptions.IgnoreCase);
                if (f == "General" || f == "") return NumberFormatType.General;
                if (f == "@") return NumberFormatType.Text;
                bool money = Regex.IsMatch(NumberFormat, "[$€£¥]|\\[\\$");
                if (money) return f.Contains("_(") || f.Contains("*") ? NumberFormatType.Accounting : NumberFormatType.Currency;
                if (f.Contains("%")) return NumberFormatType.Percent;
                if (Regex.IsMatch(f, "[dmyhs]", RegexOptions.IgnoreCase)) return NumberFormatType.Date;
                return NumberFormatType.Number;
            }
        }

        public HAlign HorizontalAlignment
        {
            get
            {
                switch (S.StyleAt(R1, C1).Alignment)
                {
                    case N.HorizontalAlignment.Left: return HAlign.Left;
                    case N.HorizontalAlignment.Center: case N.HorizontalAlignment.CenterSelection: return HAlign.Center;
                    case N.HorizontalAlignment.Right: return HAlign.Right;
                    default: return HAlign.General;
                }
            }
            set
            {
                var a = value == HAlign.Left ? N.HorizontalAlignment.Left : value == HAlign.Center ? N.HorizontalAlignment.Center
                    : value == HAlign.Right ? N.HorizontalAlignment.Right : N.HorizontalAlignment.General;
                ForEach((r, c) => { if (S.StyleAt(r, c).Alignment != a) S.SetStyle(r, c, CellUtil.ALIGNMENT, a); });
            }
        }

        public bool HorizontalAlignmentDefined => Uniform((r, c) => S.StyleAt(r, c).Alignment);
        public IFont Font => new RangeFont(this);
        public IInterior Interior => new RangeInterior(this);
        public IBorders Borders => new RangeBorders(this);

        /// <summary>In characters of the default font, as NPOI keeps it (1/256 units).</summary>
        public double ColumnWidth
        {
            get { return S.X.GetColumnWidth(C1) / 256.0; }
            set
            {
                for (int c = C1; c <= C2; c++) S.X.SetColumnWidth(c, Math.Min(255, Math.Max(0, value)) * 256);
                B.Touch();
            }
        }

        /// <summary>In points; hidden columns count 0.</summary>
        public double Width => Enumerable.Range(C1, ColumnCount).Sum(c => S.X.IsColumnHidden(c) ? 0 : S.X.GetColumnWidthInPixels(c) * 0.75);

        public double RowHeight
        {
            get { return S.X.GetRow(R1)?.HeightInPoints ?? S.X.DefaultRowHeightInPoints; }
            set
            {
                for (int r = R1; r <= R2; r++) (S.X.GetRow(r) ?? S.X.CreateRow(r)).HeightInPoints = (float)value;
                B.Touch();
            }
        }

        public string Address => GetAddress(true, true, ReferenceStyle.A1, false);

        /// <summary>External addresses carry the book and sheet: '[Book1.xls]Sheet1'!A1:B2.</summary>
        public string GetAddress(bool rowAbsolute, bool columnAbsolute, ReferenceStyle referenceStyle, bool external, IRange relativeTo = null)
        {
            // The referenceStyle and relativeTo arguments are ignored here, so the result is
            // always A1 text, while SpreadsheetGear writes R1C1 text when asked for it.
            string a = SpreadsheetGear.Address.Format(R1, C1, R2, C2, rowAbsolute, columnAbsolute, B.MaxRow, B.MaxColumn);
            return external ? SpreadsheetGear.Address.QuoteSheet("[" + B.Name + "]" + S.Name) + "!" + a : a;
        }

        public IRange Intersect(IRange range)
        {
            var o = range as Area;
            if (o == null || o.S != S) return null;
            int r1 = Math.Max(R1, o.R1), c1 = Math.Max(C1, o.C1), r2 = Math.Min(R2, o.R2), c2 = Math.Min(C2, o.C2);
            return r1 > r2 || c1 > c2 ? null : new Area(S, r1, c1, r2, c2);
        }

        /// <summary>Inserts whole rows (Down) or whole columns (Right) the size of the range.</summary>
        public void Insert(InsertShiftDirection shiftDirection)
        {
            // This moves whole rows or whole columns across the full width or height of the sheet,
            // whereas SpreadsheetGear, like Excel, shifts only the cells beside the range.
            if (shiftDirection == InsertShiftDirection.Down) S.InsertRows(R1, RowCount);
            else S.ShiftColumns(C1, ColumnCount);
        }

        public void Delete() { Delete(WholeColumns ? DeleteShiftDirection.Left : DeleteShiftDirection.Up); }

        /// <summary>Deletes the range's whole rows (Up) or whole columns (Left).</summary>
        public void Delete(DeleteShiftDirection shiftDirection)
        {
            // As with Insert, whole rows or columns go here, whereas SpreadsheetGear shifts only
            // the cells below or to the right of the range.
            if (shiftDirection == DeleteShiftDirection.Up) S.DeleteRows(R1, R2);
            else S.ShiftColumns(C2 + 1, -ColumnCount);
        }

        public void CopyDown()
        {
            if (RowCount > 1) this[0, 0, 0, ColumnCount - 1].Copy(this[1, 0, RowCount - 1, ColumnCount - 1], PasteType.All, PasteOperation.None, false, false);
        }

        /// <summary>A destination that is a multiple of the source in a direction is filled by
        /// repeating the source; otherwise it takes the source's size from its top-left cell.</summary>
        public void Copy(IRange destination, PasteType pasteType, PasteOperation pasteOperation, bool skipBlanks, bool transpose)
        {
            // The pasteOperation and transpose arguments are ignored in this stub, so nothing is
            // added, multiplied or turned, while SpreadsheetGear applies both.
            var d = (Area)destination;
            int lastCol = Math.Max(S.LastColumn, C1);
            int sr = WholeColumns ? Math.Min(RowCount, S.X.LastRowNum - R1 + 1) : RowCount;
            int sc = WholeRows ? Math.Min(ColumnCount, lastCol - C1 + 1) : ColumnCount;
            if (sr <= 0 || sc <= 0) return;
            int dr = d.WholeColumns ? sr : d.RowCount, dc = d.WholeRows ? sc : d.ColumnCount;
            if (dr % sr != 0) dr = sr;
            if (dc % sc != 0) dc = sc;
            for (int i = 0; i < dr; i++)
                for (int j = 0; j < dc; j++)
                    if (d.R1 + i <= B.MaxRow && d.C1 + j <= B.MaxColumn && !(skipBlanks && S.Get(R1 + i % sr, C1 + j % sc) == null))
                        S.CopyCell(R1 + i % sr, C1 + j % sc, d.S, d.R1 + i, d.C1 + j, pasteType);
        }

        public void Clear() { foreach (var cell in S.Existing(R1, C1, R2, C2)) S.ClearAt(cell.RowIndex, cell.ColumnIndex, true, true); }

        public void ClearContents() { foreach (var cell in S.Existing(R1, C1, R2, C2)) S.ClearAt(cell.RowIndex, cell.ColumnIndex, true, false); }

        public void ClearFormats() { foreach (var cell in S.Existing(R1, C1, R2, C2)) S.ClearAt(cell.RowIndex, cell.ColumnIndex, false, true); }

        /// <summary>Widens or narrows each column to its longest shown text.</summary>
        public void AutoFit()
        {
            // Each width here is the character count of the longest shown text plus two, up to
            // 255, not a measurement in the cell's font as SpreadsheetGear makes it.
            for (int c = C1, last = Math.Min(C2, S.LastColumn); c <= last; c++)
            {
                int len = S.Existing(0, c, B.MaxRow, c).Select(x => S.TextAt(x.RowIndex, c).Length).DefaultIfEmpty(0).Max();
                if (len > 0) S.X.SetColumnWidth(c, Math.Min(255, len + 2) * 256);
            }
            B.Touch();
        }

        /// <summary>Replaces in what each cell holds as typed (constants and formulas).</summary>
        public bool Replace(string what, string replacement, LookAt lookAt, SearchOrder searchOrder, bool matchCase)
        {
            bool any = false;
            var cmp = matchCase ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            foreach (var cell in S.Existing(R1, C1, R2, C2))
            {
                string f = S.FormulaAt(cell.RowIndex, cell.ColumnIndex), g;
                if (lookAt == LookAt.Whole) g = string.Equals(f, what, cmp) ? replacement : f;
                else g = Regex.Replace(f, Regex.Escape(what), (replacement ?? "").Replace("$", "$$"), matchCase ? RegexOptions.None : RegexOptions.IgnoreCase);
                if (g != f) { S.Enter(cell.RowIndex, cell.ColumnIndex, g); any = true; }
            }
            return any;
        }

        /// <summary>With InsertCells, rows are inserted inside the range (before its last row, or
        /// after a single row) until it holds the data; empty (DBNull) values write nothing.</summary>
        public void CopyFromDataTable(DataTable dataTable, Data.SetDataFlags flags)
        {
            int hdr = (flags & Data.SetDataFlags.NoColumnHeaders) != 0 ? 0 : 1;
            int need = dataTable.Rows.Count + hdr;
            if ((flags & Data.SetDataFlags.InsertCells) != 0 && need > RowCount) S.InsertRows(R1 + Math.Max(RowCount - 1, 1), need - RowCount);
            for (int j = 0; j < dataTable.Columns.Count; j++)
            {
                if (hdr == 1) S.SetValue(R1, C1 + j, dataTable.Columns[j].ColumnName);
                for (int i = 0; i < dataTable.Rows.Count; i++)
                    if (!(dataTable.Rows[i][j] is DBNull)) S.SetValue(R1 + hdr + i, C1 + j, dataTable.Rows[i][j]);
            }
        }
    }

    internal sealed class RangeFont : IFont
    {
        private readonly Area _r;

        internal RangeFont(Area r) { _r = r; }

        private N.IFont F => _r.S.FontAt(_r.R1, _r.C1);

        public string Name { get { return F.FontName; } set { _r.ForEach((r, c) => _r.S.SetFont(r, c, value, null, null, null, null)); } }
        public double Size { get { return F.FontHeightInPoints; } set { _r.ForEach((r, c) => _r.S.SetFont(r, c, null, value, null, null, null)); } }
        public bool Bold { get { return F.IsBold; } set { _r.ForEach((r, c) => _r.S.SetFont(r, c, null, null, value, null, null)); } }
        public bool Italic { get { return F.IsItalic; } set { _r.ForEach((r, c) => _r.S.SetFont(r, c, null, null, null, value, null)); } }
        public Color Color { get { return _r.S.FontColor(F); } set { _r.ForEach((r, c) => _r.S.SetFont(r, c, null, null, null, null, value)); } }
    }

    internal sealed class RangeInterior : IInterior
    {
        private readonly Area _r;

        internal RangeInterior(Area r) { _r = r; }

        public Color Color
        {
            get { return _r.S.FillColor(_r.R1, _r.C1); }
            set { _r.ForEach((r, c) => _r.S.SetFill(r, c, value)); }
        }

        public bool ColorDefined => _r.Uniform((r, c) => _r.S.FillColor(r, c).ToArgb());
    }

    internal sealed class RangeBorders : IBorders
    {
        private readonly Area _r;

        internal RangeBorders(Area r) { _r = r; }

        public IBorder this[BordersIndex index] => new RangeBorder(_r, index);
    }

    /// <summary>One edge of each cell. NPOI keeps style and weight as one BorderStyle; a weight set
    /// on an edge without a line is kept by the sheet until a line style is set there.</summary>
    internal sealed class RangeBorder : IBorder
    {
        private readonly Area _r;
        private readonly BordersIndex _i;

        internal RangeBorder(Area r, BordersIndex i) { _r = r; _i = i; }

        private N.BorderStyle StyleAt(int r, int c)
        {
            var st = _r.S.StyleAt(r, c);
            return _i == BordersIndex.EdgeLeft ? st.BorderLeft : _i == BordersIndex.EdgeTop ? st.BorderTop : _i == BordersIndex.EdgeBottom ? st.BorderBottom : st.BorderRight;
        }

        private short ColorAt(int r, int c)
        {
            var st = _r.S.StyleAt(r, c);
            return _i == BordersIndex.EdgeLeft ? st.LeftBorderColor : _i == BordersIndex.EdgeTop ? st.TopBorderColor : _i == BordersIndex.EdgeBottom ? st.BottomBorderColor : st.RightBorderColor;
        }

        private string Prop => _i == BordersIndex.EdgeLeft ? CellUtil.BORDER_LEFT : _i == BordersIndex.EdgeTop ? CellUtil.BORDER_TOP : _i == BordersIndex.EdgeBottom ? CellUtil.BORDER_BOTTOM : CellUtil.BORDER_RIGHT;
        private string ColorProp => _i == BordersIndex.EdgeLeft ? CellUtil.LEFT_BORDER_COLOR : _i == BordersIndex.EdgeTop ? CellUtil.TOP_BORDER_COLOR : _i == BordersIndex.EdgeBottom ? CellUtil.BOTTOM_BORDER_COLOR : CellUtil.RIGHT_BORDER_COLOR;

        private static LineStyle LineOf(N.BorderStyle b)
        {
            switch (b)
            {
                case N.BorderStyle.None: return LineStyle.None;
                case N.BorderStyle.Dashed: case N.BorderStyle.MediumDashed: return LineStyle.Dash;
                case N.BorderStyle.Dotted: return LineStyle.Dot;
                case N.BorderStyle.Double: return LineStyle.Double;
                case N.BorderStyle.DashDot: case N.BorderStyle.MediumDashDot: return LineStyle.DashDot;
                case N.BorderStyle.DashDotDot: case N.BorderStyle.MediumDashDotDot: return LineStyle.DashDotDot;
                case N.BorderStyle.SlantedDashDot: return LineStyle.SlantDashDot;
                default: return LineStyle.Continuous;
            }
        }

        private static BorderWeight WeightOf(N.BorderStyle b)
        {
            switch (b)
            {
                case N.BorderStyle.None: case N.BorderStyle.Hair: return BorderWeight.Hairline;
                case N.BorderStyle.Medium: case N.BorderStyle.MediumDashed: case N.BorderStyle.MediumDashDot:
                case N.BorderStyle.MediumDashDotDot: case N.BorderStyle.SlantedDashDot: return BorderWeight.Medium;
                case N.BorderStyle.Thick: case N.BorderStyle.Double: return BorderWeight.Thick;
                default: return BorderWeight.Thin;
            }
        }

        private static N.BorderStyle Compose(LineStyle l, BorderWeight w)
        {
            bool heavy = w >= BorderWeight.Medium;
            switch (l)
            {
                case LineStyle.None: return N.BorderStyle.None;
                case LineStyle.Dash: return heavy ? N.BorderStyle.MediumDashed : N.BorderStyle.Dashed;
                case LineStyle.Dot: return N.BorderStyle.Dotted;
                case LineStyle.Double: return N.BorderStyle.Double;
                case LineStyle.DashDot: return heavy ? N.BorderStyle.MediumDashDot : N.BorderStyle.DashDot;
                case LineStyle.DashDotDot: return heavy ? N.BorderStyle.MediumDashDotDot : N.BorderStyle.DashDotDot;
                case LineStyle.SlantDashDot: return N.BorderStyle.SlantedDashDot;
                default: return w == BorderWeight.Hairline ? N.BorderStyle.Hair : w == BorderWeight.Medium ? N.BorderStyle.Medium : w == BorderWeight.Thick ? N.BorderStyle.Thick : N.BorderStyle.Thin;
            }
        }

        private void Write(int r, int c, N.BorderStyle b) { if (StyleAt(r, c) != b) _r.S.SetStyle(r, c, Prop, b); }

        public BorderWeight Weight
        {
            get { return WeightOf(StyleAt(_r.R1, _r.C1)); }
            set
            {
                _r.ForEach((r, c) =>
                {
                    var l = LineOf(StyleAt(r, c));
                    if (l != LineStyle.None) Write(r, c, Compose(l, value));
                    else _r.S.PendingWeights[Tuple.Create(r, c, _i)] = value;
                });
            }
        }

        public LineStyle LineStyle
        {
            get { return LineOf(StyleAt(_r.R1, _r.C1)); }
            set
            {
                _r.ForEach((r, c) =>
                {
                    var cur = StyleAt(r, c);
                    var key = Tuple.Create(r, c, _i);
                    if (!_r.S.PendingWeights.TryGetValue(key, out var w)) w = cur == N.BorderStyle.None ? BorderWeight.Thin : WeightOf(cur);
                    _r.S.PendingWeights.Remove(key);
                    Write(r, c, Compose(value, w));
                });
            }
        }

        /// <summary>Transparent where there is no line.</summary>
        public Color Color
        {
            get { return StyleAt(_r.R1, _r.C1) == N.BorderStyle.None ? Color.Transparent : _r.S.IndexColor(ColorAt(_r.R1, _r.C1), Color.FromArgb(0, 0, 0)); }
            set
            {
                short idx = _r.S.IndexOf(value);
                _r.ForEach((r, c) => { if (ColorAt(r, c) != idx) _r.S.SetStyle(r, c, ColorProp, idx); });
            }
        }

        public bool ColorDefined => _r.Uniform(ColorAt);
        public bool LineStyleDefined => _r.Uniform((r, c) => LineOf(StyleAt(r, c)));
    }

    /// <summary>A1 addresses: "B3", "$A$1:$C$9", "A:IV" (whole columns), "2:5" (whole rows), with an
    /// optional sheet part "Sheet1!", "'My Sheet'!" or "'[Book1.xls]Sheet1'!".</summary>
    internal static class Address
    {
        private static readonly Regex Part = new Regex(@"^([A-Za-z]{1,3})?([0-9]{1,7})?$");
        private static readonly Regex PlainName = new Regex(@"^[A-Za-z_][A-Za-z0-9_.]*$");

        internal static bool TryParse(string s, int maxRow, int maxCol, out int r1, out int c1, out int r2, out int c2)
        {
            r1 = c1 = r2 = c2 = -1;
            var parts = (s ?? "").Trim().Replace("$", "").Split(':');
            if (parts.Length > 2) return false;
            var a = Part.Match(parts[0]);
            var b = Part.Match(parts[parts.Length - 1]);
            if (!a.Success || !b.Success) return false;
            bool aCol = a.Groups[1].Success, aRow = a.Groups[2].Success, bCol = b.Groups[1].Success, bRow = b.Groups[2].Success;
            if (aCol && aRow && bCol && bRow) { c1 = Col(a); r1 = Row(a); c2 = Col(b); r2 = Row(b); }
            else if (parts.Length == 2 && aCol && bCol && !aRow && !bRow) { c1 = Col(a); c2 = Col(b); r1 = 0; r2 = maxRow; }
            else if (parts.Length == 2 && aRow && bRow && !aCol && !bCol) { r1 = Row(a); r2 = Row(b); c1 = 0; c2 = maxCol; }
            else return false;
            return r1 >= 0 && r2 >= 0 && r1 <= maxRow && r2 <= maxRow && c1 <= maxCol && c2 <= maxCol;
        }

        private static int Col(Match m) { return m.Groups[1].Value.ToUpperInvariant().Aggregate(0, (n, ch) => n * 26 + ch - 'A' + 1) - 1; }

        private static int Row(Match m) { return int.Parse(m.Groups[2].Value) - 1; }

        /// <summary>The range a reference names, on 'dflt' when it names no sheet; throws when it is none.</summary>
        internal static Area Resolve(Book book, string reference, Sheet dflt)
        {
            string addr = (reference ?? "").Trim().TrimStart('=');
            Sheet sheet = dflt;
            int bang = addr.LastIndexOf('!');
            if (bang >= 0)
            {
                string name = addr.Substring(0, bang).Trim();
                addr = addr.Substring(bang + 1);
                if (name.Length > 1 && name[0] == '\'' && name[name.Length - 1] == '\'') name = name.Substring(1, name.Length - 2).Replace("''", "'");
                name = name.Substring(name.LastIndexOf(']') + 1);
                sheet = book.SheetNamed(name);
            }
            if (sheet == null || !TryParse(addr, book.MaxRow, book.MaxColumn, out int r1, out int c1, out int r2, out int c2))
                throw new ArgumentException("Not a valid reference: " + reference);
            return new Area(sheet, r1, c1, r2, c2);
        }

        internal static string Column(int c)
        {
            string s = "";
            for (c++; c > 0; c = (c - 1) / 26) s = (char)('A' + (c - 1) % 26) + s;
            return s;
        }

        internal static string Format(int r1, int c1, int r2, int c2, bool rowAbs, bool colAbs, int maxRow, int maxCol)
        {
            Func<int, string> rs = r => (rowAbs ? "$" : "") + (r + 1);
            Func<int, string> cs = c => (colAbs ? "$" : "") + Column(c);
            if (r1 == 0 && r2 == maxRow) return cs(c1) + ":" + cs(c2);
            if (c1 == 0 && c2 == maxCol) return rs(r1) + ":" + rs(r2);
            string a = cs(c1) + rs(r1);
            return r1 == r2 && c1 == c2 ? a : a + ":" + cs(c2) + rs(r2);
        }

        internal static string QuoteSheet(string name)
        {
            return PlainName.IsMatch(name) && !Part.IsMatch(name) ? name : "'" + name.Replace("'", "''") + "'";
        }
    }
}
