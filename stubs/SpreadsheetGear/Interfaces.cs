// Stand-in for SpreadsheetGear, handing on to NPOI: the interfaces of the workbook model, with the
// members the parts call. Row and column numbers are zero-based, as in SpreadsheetGear.
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;

namespace SpreadsheetGear
{
    public interface IWorkbookSet
    {
        IWorkbooks Workbooks { get; }
        bool BackgroundCalculation { get; set; }
        CultureInfo Culture { get; }
        void GetLock();
        void ReleaseLock();
    }

    public interface IWorkbooks
    {
        int Count { get; }
        IWorkbook this[int index] { get; }
        /// <summary>Nothing when no open workbook has that name.</summary>
        IWorkbook this[string name] { get; }
        IWorkbook Open(string fileName);
        IWorkbook OpenFromStream(Stream stream);
        void Close();
    }

    public interface IWorkbook
    {
        IWorkbookSet WorkbookSet { get; }
        IWorksheets Worksheets { get; }
        INames Names { get; }
        IWorksheet ActiveSheet { get; }
        /// <summary>The path it was opened from or saved to; "" for a workbook read from a stream.</summary>
        string FullName { get; set; }
        string Name { get; }
        void Save();
        void SaveAs(string fileName, FileFormat fileFormat);
        void SaveToStream(Stream stream, FileFormat fileFormat);
    }

    public interface ISheet
    {
        string Name { get; set; }
    }

    public interface IWorksheet : ISheet
    {
        IRange Cells { get; }
        IRange Range { get; }
        IRange UsedRange { get; }
        IWorkbook Workbook { get; }
        bool ProtectContents { get; set; }
        IWorksheetWindowInfo WindowInfo { get; }
        IPageSetup PageSetup { get; }
        void Delete();
        object EvaluateValue(string formula);
    }

    public interface IWorksheets : IEnumerable<IWorksheet>
    {
        int Count { get; }
        IWorksheet this[int index] { get; }
        /// <summary>Nothing when no sheet has that name.</summary>
        IWorksheet this[string name] { get; }
        IWorksheet Add();
    }

    public interface INames : IEnumerable<IName>
    {
        /// <summary>Nothing when the name is not defined.</summary>
        IName this[string name] { get; }
    }

    public interface IName
    {
        string Name { get; }
        /// <summary>Nothing when the name does not refer to a plain range.</summary>
        IRange RefersToRange { get; }
    }

    public interface IPageSetup
    {
        string PrintArea { get; set; }
    }

    public interface IWorksheetWindowInfo
    {
        bool FreezePanes { get; set; }
        int ScrollRow { get; set; }
        int ScrollColumn { get; set; }
        int SplitRows { get; set; }
        int SplitColumns { get; set; }
        bool DisplayGridlines { get; set; }
        bool DisplayHeadings { get; set; }
        IPane ActivePane { get; }
        IPanes Panes { get; }
    }

    public interface IWorkbookWindowInfo
    {
        bool DisplayWorkbookTabs { get; set; }
    }

    public interface IPanes
    {
        IPane this[int index] { get; }
    }

    public interface IPane
    {
        int Index { get; }
        int ScrollRow { get; set; }
        int ScrollColumn { get; set; }
    }

    /// <summary>
    /// A block of cells on one worksheet. Indexers take offsets from the top-left cell (negative
    /// offsets reach above or left of it). Enumerating gives cells, or rows for Rows, or columns for
    /// Columns; Count counts the same things.
    /// </summary>
    public interface IRange : IEnumerable
    {
        IRange this[int row, int column] { get; }
        IRange this[int row1, int column1, int row2, int column2] { get; }
        /// <summary>An A1 address taken relative to the top-left cell; throws when it is no address.</summary>
        IRange this[string address] { get; }
        IRange Cells { get; }
        IRange Rows { get; }
        IRange Columns { get; }
        IRange EntireRow { get; }
        IRange EntireColumn { get; }
        IRange Range { get; }
        int Row { get; }
        int Column { get; }
        int RowCount { get; }
        int ColumnCount { get; }
        int Count { get; }
        int AreaCount { get; }
        IWorksheet Worksheet { get; }
        IWorkbookSet WorkbookSet { get; }
        object Value { get; set; }
        string Formula { get; set; }
        string Text { get; }
        bool HasFormula { get; }
        bool Locked { get; set; }
        bool Hidden { get; set; }
        string NumberFormat { get; set; }
        bool NumberFormatDefined { get; }
        NumberFormatType NumberFormatType { get; }
        HAlign HorizontalAlignment { get; set; }
        bool HorizontalAlignmentDefined { get; }
        IFont Font { get; }
        IInterior Interior { get; }
        IBorders Borders { get; }
        double ColumnWidth { get; set; }
        double Width { get; }
        double RowHeight { get; set; }
        string Address { get; }
        string GetAddress(bool rowAbsolute, bool columnAbsolute, ReferenceStyle referenceStyle, bool external, IRange relativeTo = null);
        IRange Intersect(IRange range);
        void Insert(InsertShiftDirection shiftDirection);
        void Delete();
        void Delete(DeleteShiftDirection shiftDirection);
        void CopyDown();
        void Copy(IRange destination, PasteType pasteType, PasteOperation pasteOperation, bool skipBlanks, bool transpose);
        void Clear();
        void ClearContents();
        void ClearFormats();
        void AutoFit();
        bool Replace(string what, string replacement, LookAt lookAt, SearchOrder searchOrder, bool matchCase);
        void CopyFromDataTable(DataTable dataTable, Data.SetDataFlags flags);
    }

    public interface IFont
    {
        string Name { get; set; }
        double Size { get; set; }
        bool Bold { get; set; }
        bool Italic { get; set; }
        Color Color { get; set; }
    }

    public interface IInterior
    {
        /// <summary>Transparent when the cells have no fill.</summary>
        Color Color { get; set; }
        bool ColorDefined { get; }
    }

    public interface IBorders
    {
        IBorder this[BordersIndex index] { get; }
    }

    public interface IBorder
    {
        BorderWeight Weight { get; set; }
        LineStyle LineStyle { get; set; }
        Color Color { get; set; }
        bool ColorDefined { get; }
        bool LineStyleDefined { get; }
    }
}
