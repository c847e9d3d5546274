// Stand-in for SpreadsheetGear, handing on to NPOI: the factory, workbook sets and workbooks. A
// workbook holds an NPOI workbook (HSSF for .xls, XSSF for .xlsx), reads and writes it through NPOI
// and computes formulas with NPOI's evaluator.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using NPOI.HSSF.UserModel;
using NPOI.SS.Formula;
using NPOI.XSSF.UserModel;
using N = NPOI.SS.UserModel;

namespace SpreadsheetGear
{
    public static class Factory
    {
        public static IWorkbookSet GetWorkbookSet() { return new WorkbookSet(CultureInfo.CurrentCulture); }

        public static IWorkbookSet GetWorkbookSet(CultureInfo culture) { return new WorkbookSet(culture); }

        public static IWorkbook GetWorkbook(string fileName) { return GetWorkbookSet().Workbooks.Open(fileName); }
    }

    /// <summary>
    /// Workbooks sharing one culture and one lock (re-entrant, per thread). Views listen to Changed,
    /// raised after a change once the outermost lock is released, or at once when no lock is held.
    /// </summary>
    internal sealed class WorkbookSet : IWorkbookSet, IWorkbooks
    {
        private readonly object _sync = new object();
        private int _depth;
        private bool _dirty;
        internal readonly List<Book> Books = new List<Book>();
        internal Book ActiveBook;
        internal event EventHandler Changed;

        internal WorkbookSet(CultureInfo culture) { Culture = culture; }

        public CultureInfo Culture { get; }
        /// <summary>
        /// Only keeps the value: formulas here are computed by NPOI's evaluator when a result is
        /// asked for, while in SpreadsheetGear setting this to true makes the workbook set
        /// recalculate on a background thread.
        /// </summary>
        public bool BackgroundCalculation { get; set; }
        public IWorkbooks Workbooks => this;

        public void GetLock() { Monitor.Enter(_sync); _depth++; }

        /// <summary>Releasing a lock this thread does not hold does nothing.</summary>
        public void ReleaseLock()
        {
            if (!Monitor.IsEntered(_sync)) return;
            bool raise = --_depth == 0 && _dirty;
            if (raise) _dirty = false;
            Monitor.Exit(_sync);
            if (raise) Changed?.Invoke(this, EventArgs.Empty);
        }

        internal void Touch()
        {
            if (_depth > 0 && Monitor.IsEntered(_sync)) _dirty = true;
            else Changed?.Invoke(this, EventArgs.Empty);
        }

        public int Count => Books.Count;
        public IWorkbook this[int index] => Books[index];
        public IWorkbook this[string name] => Books.FirstOrDefault(b => string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase));

        public IWorkbook Open(string fileName)
        {
            var path = Path.GetFullPath(fileName);
            byte[] bytes;
            using (var fs = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)) bytes = ReadAll(fs);
            return Add(new Book(this, bytes, path));
        }

        public IWorkbook OpenFromStream(Stream stream) { if (stream.CanSeek) stream.Position = 0; return Add(new Book(this, ReadAll(stream), "")); }

        public void Close() { Books.Clear(); ActiveBook = null; Touch(); }

        private Book Add(Book book)
        {
            Books.Add(book);
            if (ActiveBook == null) ActiveBook = book;
            return book;
        }

        private static byte[] ReadAll(Stream stream)
        {
            var ms = new MemoryStream();
            stream.CopyTo(ms);
            return ms.ToArray();
        }
    }

    /// <summary>One workbook over an NPOI workbook. Undo snapshots replace the NPOI workbook in place
    /// (Restore), and the sheet wrappers are bound again by name, so ranges held by callers stay valid.</summary>
    internal sealed class Book : IWorkbook, IWorksheets
    {
        internal readonly WorkbookSet Set;
        internal N.IWorkbook X;
        internal N.IFormulaEvaluator Ev;
        internal IFormulaParsingWorkbook ParseWb;
        internal N.DataFormatter Fmt;
        internal readonly List<Sheet> Sheets = new List<Sheet>();
        internal readonly Dictionary<string, short> StyleCache = new Dictionary<string, short>();
        internal readonly WorkbookWindowInfo WindowInfo = new WorkbookWindowInfo();
        internal readonly Windows.Forms.CommandManager Commands;
        private string _fullName;

        internal Book(WorkbookSet set, byte[] bytes, string fullName)
        {
            Set = set;
            _fullName = fullName;
            Commands = new Windows.Forms.CommandManager(this);
            Load(bytes);
        }

        internal bool IsXls => X is HSSFWorkbook;
        internal int MaxRow => IsXls ? 65535 : 1048575;
        internal int MaxColumn => IsXls ? 255 : 16383;

        private void Load(byte[] bytes)
        {
            X = N.WorkbookFactory.Create(new MemoryStream(bytes));
            var old = Sheets.ToList();
            Sheets.Clear();
            for (int i = 0; i < X.NumberOfSheets; i++)
            {
                var ns = X.GetSheetAt(i);
                var s = old.FirstOrDefault(o => o.X.SheetName == ns.SheetName) ?? new Sheet(this);
                s.X = ns;
                Sheets.Add(s);
            }
            StyleCache.Clear();
            Fmt = new N.DataFormatter(Set.Culture);
            Structure();
        }

        /// <summary>After sheets are added, removed or renamed, or rows and columns move.</summary>
        internal void Structure()
        {
            Ev = X.GetCreationHelper().CreateFormulaEvaluator();
            Ev.IgnoreMissingWorkbooks = true;
            ParseWb = IsXls ? (IFormulaParsingWorkbook)HSSFEvaluationWorkbook.Create(X) : XSSFEvaluationWorkbook.Create(X);
            Set.Touch();
        }

        /// <summary>After cells change: computed results are dropped and views told.</summary>
        internal void Touch()
        {
            Ev.ClearAllCachedResultValues();
            Set.Touch();
        }

        internal byte[] Snapshot()
        {
            var ms = new MemoryStream();
            X.Write(ms, true);
            return ms.ToArray();
        }

        internal void Restore(byte[] bytes) { Load(bytes); }

        /// <summary>Applies a row or column shift to the formulas of every sheet and to the names.</summary>
        internal void AdjustFormulas(FormulaShifter shifter)
        {
            var render = (IFormulaRenderingWorkbook)ParseWb;
            for (int i = 0; i < Sheets.Count; i++)
            {
                int ext = ParseWb.GetExternalSheetIndex(Sheets[i].X.SheetName);
                foreach (N.IRow row in Sheets[i].X)
                    foreach (var cell in row.Cells.Where(c => c.CellType == N.CellType.Formula))
                        try
                        {
                            var ptgs = FormulaParser.Parse(cell.CellFormula, ParseWb, FormulaType.Cell, i, row.RowNum);
                            if (shifter.AdjustFormula(ptgs, ext)) cell.SetCellFormula(FormulaRenderer.ToFormulaString(render, ptgs));
                        }
                        catch { }
            }
            foreach (var name in X.GetAllNames().Where(n => !n.IsFunctionName && n.RefersToFormula != null))
                try
                {
                    var ptgs = FormulaParser.Parse(name.RefersToFormula, ParseWb, FormulaType.NamedRange, name.SheetIndex);
                    if (shifter.AdjustFormula(ptgs, -1)) name.RefersToFormula = FormulaRenderer.ToFormulaString(render, ptgs);
                }
                catch { }
        }

        internal Sheet SheetNamed(string name)
        {
            return Sheets.FirstOrDefault(s => string.Equals(s.X.SheetName, name, StringComparison.OrdinalIgnoreCase));
        }

        // IWorkbook
        public IWorkbookSet WorkbookSet => Set;
        public IWorksheets Worksheets => this;
        public INames Names => new NameList(this);
        public IWorksheet ActiveSheet => Sheets.Count == 0 ? null : Sheets[Math.Min(Math.Max(X.ActiveSheetIndex, 0), Sheets.Count - 1)];

        internal void Activate(Sheet sheet)
        {
            int i = Sheets.IndexOf(sheet);
            if (i >= 0 && i != X.ActiveSheetIndex) { X.SetActiveSheet(i); X.SetSelectedTab(i); }
        }

        public string FullName
        {
            get { return _fullName; }
            set { _fullName = value ?? ""; }
        }

        public string Name => _fullName == "" ? "Book1" : Path.GetFileName(_fullName);

        public void Save() { SaveAs(_fullName, IsXls ? FileFormat.Excel8 : FileFormat.OpenXMLWorkbook); }

        /// <summary>An .xls name is written as Excel 97 and an .xlsx name as Open XML, whatever the
        /// format asked.</summary>
        public void SaveAs(string fileName, FileFormat fileFormat)
        {
            // SpreadsheetGear writes the format passed whatever the name's extension; here the
            // extension wins, so SaveAs("out.xls", FileFormat.OpenXMLWorkbook) writes Excel 97,
            // and only other extensions keep the format passed.
            string ext = Path.GetExtension(fileName).ToLowerInvariant();
            if (ext == ".xls") fileFormat = FileFormat.Excel8;
            else if (ext == ".xlsx") fileFormat = FileFormat.OpenXMLWorkbook;
            using (var fs = new FileStream(fileName, FileMode.Create, FileAccess.Write)) SaveToStream(fs, fileFormat);
            _fullName = Path.GetFullPath(fileName);
        }

        /// <summary>Formula results are computed and stored first, so other readers see current
        /// values. The workbook is written in the format asked: Excel8 as Excel 97 (HSSF),
        /// OpenXMLWorkbook as Open XML (XSSF); a workbook held in the other format is copied into
        /// it first (CopyAs).</summary>
        public void SaveToStream(Stream stream, FileFormat fileFormat)
        {
            foreach (var s in Sheets)
                foreach (N.IRow row in s.X)
                    foreach (var cell in row.Cells)
                        if (cell.CellType == N.CellType.Formula)
                            try { Ev.EvaluateFormulaCell(cell); } catch { }
            (IsXls == (fileFormat == FileFormat.Excel8) ? X : CopyAs(fileFormat == FileFormat.Excel8)).Write(stream, true);
        }

        /// <summary>The sheets (shown or hidden; cells, formulas, styles, merged cells, row heights,
        /// column widths, hidden rows and columns) and the defined names copied into a new workbook of the other
        /// format. A formula the target can't hold keeps its computed value.</summary>
        private N.IWorkbook CopyAs(bool xls)
        {
            N.IWorkbook to = xls ? (N.IWorkbook)new HSSFWorkbook() : new XSSFWorkbook();
            var styles = new Dictionary<short, N.ICellStyle>();
            for (int i = 0; i < X.NumberOfSheets; i++)
            {
                N.ISheet from = X.GetSheetAt(i), sheet = to.CreateSheet(from.SheetName);
                to.SetSheetHidden(i, X.IsSheetVeryHidden(i) ? N.SheetState.VeryHidden : X.IsSheetHidden(i) ? N.SheetState.Hidden : N.SheetState.Visible);
                int lastColumn = 0;
                foreach (N.IRow row in from)
                {
                    var copy = sheet.CreateRow(row.RowNum);
                    if (row.Height != from.DefaultRowHeight) copy.Height = row.Height;
                    copy.ZeroHeight = row.ZeroHeight;
                    lastColumn = Math.Max(lastColumn, row.LastCellNum);
                    foreach (var cell in row.Cells)
                    {
                        var c = copy.CreateCell(cell.ColumnIndex);
                        c.CellStyle = CopyStyle(to, cell.CellStyle, styles);
                        var type = cell.CellType == N.CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
                        if (type == N.CellType.Numeric) c.SetCellValue(cell.NumericCellValue);
                        else if (type == N.CellType.String) c.SetCellValue(cell.StringCellValue);
                        else if (type == N.CellType.Boolean) c.SetCellValue(cell.BooleanCellValue);
                        if (cell.CellType == N.CellType.Formula) try { c.SetCellFormula(cell.CellFormula); } catch { }
                    }
                }
                for (int col = 0; col <= lastColumn; col++)
                {
                    sheet.SetColumnWidth(col, from.GetColumnWidth(col));
                    sheet.SetColumnHidden(col, from.IsColumnHidden(col));
                }
                foreach (var region in from.MergedRegions) sheet.AddMergedRegion(region);
            }
            foreach (var name in X.GetAllNames().Where(n => !n.IsFunctionName && n.RefersToFormula != null))
                try
                {
                    var copy = to.CreateName();
                    copy.NameName = name.NameName;
                    copy.SheetIndex = name.SheetIndex;
                    copy.RefersToFormula = name.RefersToFormula;
                }
                catch { }
            return to;
        }

        /// <summary>
        /// Carries over only the number format, alignment, wrap, indent, locked and hidden flags,
        /// border styles, fill pattern and colours, and the font's name, height, bold, italic,
        /// underline and colour; border colours and every other style or font setting are left at
        /// the new workbook's defaults, whereas SpreadsheetGear keeps cell formatting when it saves
        /// a workbook in the other format.
        /// </summary>
        private N.ICellStyle CopyStyle(N.IWorkbook to, N.ICellStyle from, Dictionary<short, N.ICellStyle> styles)
        {
            if (styles.TryGetValue(from.Index, out var style)) return style;
            style = styles[from.Index] = to.CreateCellStyle();
            style.DataFormat = to.CreateDataFormat().GetFormat(from.GetDataFormatString());
            style.Alignment = from.Alignment;
            style.VerticalAlignment = from.VerticalAlignment;
            style.WrapText = from.WrapText;
            style.Indention = from.Indention;
            style.IsLocked = from.IsLocked;
            style.IsHidden = from.IsHidden;
            style.BorderLeft = from.BorderLeft; style.BorderRight = from.BorderRight;
            style.BorderTop = from.BorderTop; style.BorderBottom = from.BorderBottom;
            style.FillPattern = from.FillPattern;
            style.FillForegroundColor = from.FillForegroundColor;
            style.FillBackgroundColor = from.FillBackgroundColor;
            N.IFont f = from.GetFont(X), font = to.CreateFont();
            font.FontName = f.FontName;
            font.FontHeight = f.FontHeight;
            font.IsBold = f.IsBold;
            font.IsItalic = f.IsItalic;
            font.Underline = f.Underline;
            font.Color = f.Color;
            style.SetFont(font);
            return style;
        }

        // IWorksheets
        int IWorksheets.Count => Sheets.Count;
        IWorksheet IWorksheets.this[int index] => Sheets[index];
        IWorksheet IWorksheets.this[string name] => SheetNamed(name);

        IWorksheet IWorksheets.Add()
        {
            int n = Sheets.Count + 1;
            while (SheetNamed("Sheet" + n) != null) n++;
            var s = new Sheet(this) { X = X.CreateSheet("Sheet" + n) };
            Sheets.Add(s);
            Structure();
            return s;
        }

        IEnumerator<IWorksheet> IEnumerable<IWorksheet>.GetEnumerator() { return Sheets.Cast<IWorksheet>().ToList().GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return Sheets.GetEnumerator(); }
    }

    /// <summary>The defined names: workbook-level names first, then names local to a sheet.</summary>
    internal sealed class NameList : INames
    {
        private readonly Book _book;

        internal NameList(Book book) { _book = book; }

        public IName this[string name]
        {
            get
            {
                var all = _book.X.GetAllNames().Where(n => string.Equals(n.NameName, name, StringComparison.OrdinalIgnoreCase)).ToList();
                var found = all.FirstOrDefault(n => n.SheetIndex < 0) ?? all.FirstOrDefault();
                return found == null ? null : new DefinedName(_book, found);
            }
        }

        public IEnumerator<IName> GetEnumerator()
        {
            return _book.X.GetAllNames().Where(n => !n.IsFunctionName).Select(n => (IName)new DefinedName(_book, n)).ToList().GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    internal sealed class DefinedName : IName
    {
        private readonly Book _book;
        private readonly N.IName _x;

        internal DefinedName(Book book, N.IName x) { _book = book; _x = x; }

        public string Name => _x.NameName;

        /// <summary>Only plain references ("Sheet1!$A$1:$C$9"); of a union, its first area.</summary>
        public IRange RefersToRange
        {
            get
            {
                try { return Address.Resolve(_book, _x.RefersToFormula.Split(',')[0], null); }
                catch { return null; }
            }
        }
    }

    internal sealed class WorkbookWindowInfo : IWorkbookWindowInfo
    {
        public bool DisplayWorkbookTabs { get; set; } = true;
    }
}
