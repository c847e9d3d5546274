// Stand-in for SpreadsheetGear, handing on to NPOI: the enums the parts use. LineStyle and
// BorderWeight keep the numbers of Renvetro.Data.Styles.LineStyle and LineWeight, which the parts
// convert to and from these by number.
using System;

namespace SpreadsheetGear
{
    public enum FileFormat { Excel8, OpenXMLWorkbook }

    public enum HAlign { General, Left, Center, Right }

    public enum BordersIndex { EdgeLeft, EdgeTop, EdgeBottom, EdgeRight }

    public enum LineStyle { None = 0, DashDotDot = 1, DashDot = 2, Dot = 3, Dash = 4, SlantDashDot = 5, Continuous = 6, Double = 7 }

    public enum BorderWeight { Hairline = 0, Thin = 1, Medium = 2, Thick = 3 }

    public enum ReferenceStyle { A1 }

    public enum LookAt { Whole, Part }

    public enum SearchOrder { ByRows }

    public enum InsertShiftDirection { Down, Right }

    public enum DeleteShiftDirection { Up, Left }

    public enum PasteType { All, Formulas, Values, Formats }

    public enum PasteOperation { None }

    public enum NumberFormatType { General, Number, Currency, Accounting, Date, Percent, Text }
}

namespace SpreadsheetGear.Data
{
    [Flags]
    public enum SetDataFlags { None = 0, NoColumnHeaders = 1, InsertCells = 2 }
}

namespace SpreadsheetGear.Windows.Forms
{
    public enum CommandUndoSupport { NotSupported, Supported }

    /// <summary>The pages of the format dialog; the parts pass 31 (all but protection) or 63.</summary>
    [Flags]
    public enum RangeExplorerCategoryFlags { Number = 1, Alignment = 2, Font = 4, Border = 8, Pattern = 16, Protection = 32 }
}
