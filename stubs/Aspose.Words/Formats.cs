// Stand-in for Aspose.Words: the enums and formatting objects (font, paragraph, page setup, cell,
// row, styles) that the document tree carries. Measures are in points, as in the real library.
// A font keeps only the attributes set on it and reads the rest from its fallback (the paragraph's
// style, then Normal), so a heading keeps its style's look unless a run overrides it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Aspose.Words
{
    public enum SaveFormat { Unknown = 0, Doc = 10, Docx = 20, Rtf = 30 }
    public enum BreakType { ParagraphBreak, PageBreak, ColumnBreak, SectionBreakContinuous, SectionBreakNewColumn, SectionBreakNewPage, SectionBreakEvenPage, SectionBreakOddPage, LineBreak }
    public enum ParagraphAlignment { Left = 0, Center = 1, Right = 2, Justify = 3 }
    public enum Orientation { Portrait = 1, Landscape = 2 }
    public enum HeaderFooterType { HeaderEven, HeaderPrimary, FooterEven, FooterPrimary, HeaderFirst, FooterFirst }
    public enum Underline { None = 0, Single = 1 }
    public enum StyleType { Paragraph = 1, Character = 2, Table = 3, List = 4 }
    public enum StyleIdentifier { Normal = 0, Heading1 = 1, Heading2, Heading3, Heading4, Heading5, Heading6, Heading7, Heading8, Heading9, User = 4094 }

    public class Font
    {
        internal string name; internal double? size; internal bool? bold, italic, strike; internal Underline? underline; internal Color? color;
        internal Func<Font> Fallback;

        internal Font(Func<Font> fallback) { Fallback = fallback; }

        private Font Base { get { return Fallback == null ? null : Fallback(); } }
        public string Name { get { return name ?? (Base != null ? Base.Name : "Times New Roman"); } set { name = value; } }
        public double Size { get { return size ?? (Base != null ? Base.Size : 12); } set { size = value; } }
        public bool Bold { get { return bold ?? (Base != null && Base.Bold); } set { bold = value; } }
        public bool Italic { get { return italic ?? (Base != null && Base.Italic); } set { italic = value; } }
        public bool StrikeThrough { get { return strike ?? (Base != null && Base.StrikeThrough); } set { strike = value; } }
        public Underline Underline { get { return underline ?? (Base != null ? Base.Underline : Underline.None); } set { underline = value; } }
        public Color Color { get { return color ?? (Base != null ? Base.Color : Color.Empty); } set { color = value; } }

        /// <summary>Copies the attributes set on this font (not the inherited ones).</summary>
        internal void CopyTo(Font target)
        {
            target.name = name; target.size = size; target.bold = bold; target.italic = italic;
            target.strike = strike; target.underline = underline; target.color = color;
        }
    }

    public class ParagraphFormat
    {
        internal Paragraph Owner;
        private string _styleName = "Normal";
        public ParagraphAlignment Alignment { get; set; }
        public double LeftIndent { get; set; }
        public double SpaceAfter { get; set; }
        public double SpaceBefore { get; set; }
        public bool SpaceAfterAuto { get; set; }

        internal ParagraphFormat(Paragraph owner) { Owner = owner; }

        /// <summary>An unknown name adds a paragraph style of that name to the document.</summary>
        public string StyleName
        {
            get { return _styleName; }
            set
            {
                _styleName = string.IsNullOrEmpty(value) ? "Normal" : value;
                var doc = Owner == null ? null : Owner.Document;
                if (doc != null && doc.Styles[_styleName] == null) doc.Styles.Add(StyleType.Paragraph, _styleName);
            }
        }

        public StyleIdentifier StyleIdentifier
        {
            get
            {
                // Only "Normal" and "Heading N" names map to their identifiers in this stub; any
                // other name, including Word's other built-in styles such as Title, gives User,
                // whereas Aspose.Words gives those built-in styles their own identifiers.
                if (_styleName.StartsWith("Heading ", StringComparison.OrdinalIgnoreCase))
                    return (StyleIdentifier)int.Parse(_styleName.Substring(8));
                return _styleName == "Normal" ? StyleIdentifier.Normal : StyleIdentifier.User;
            }
            // Every identifier other than Normal is turned into "Heading " plus its number here,
            // which fits only Heading1 to Heading9; Aspose.Words instead applies the built-in
            // style that the identifier names.
            set { StyleName = value == StyleIdentifier.Normal ? "Normal" : "Heading " + (int)value; }
        }

        public Style Style { get { var doc = Owner.Document; return doc.Styles[_styleName] ?? doc.Styles["Normal"]; } }

        internal void CopyTo(ParagraphFormat target)
        {
            target._styleName = _styleName; target.Alignment = Alignment; target.LeftIndent = LeftIndent;
            target.SpaceAfter = SpaceAfter; target.SpaceBefore = SpaceBefore; target.SpaceAfterAuto = SpaceAfterAuto;
        }
    }

    public class PageSetup
    {
        public double PageWidth { get; set; } = 612;
        public double PageHeight { get; set; } = 792;
        public double LeftMargin { get; set; } = 72;
        public double RightMargin { get; set; } = 72;
        public double TopMargin { get; set; } = 72;
        public double BottomMargin { get; set; } = 72;
        public double HeaderDistance { get; set; } = 36;
        public double FooterDistance { get; set; } = 36;
        public bool RestartPageNumbering { get; set; }
        public int PageStartingNumber { get; set; } = 1;

        /// <summary>Changing the orientation swaps the page's width and height, as Word does.</summary>
        public Orientation Orientation
        {
            get { return PageWidth > PageHeight ? Orientation.Landscape : Orientation.Portrait; }
            set
            {
                if (value != Orientation)
                {
                    double w = PageWidth; PageWidth = PageHeight; PageHeight = w;
                }
            }
        }

        internal PageSetup Clone() { return (PageSetup)MemberwiseClone(); }
    }

    public class CellFormat
    {
        /// <summary>Width in points; 0 shares the row's free width among such cells.</summary>
        public double Width { get; set; }
        internal CellFormat Clone() { return (CellFormat)MemberwiseClone(); }
    }

    public class RowFormat
    {
        public double LeftIndent { get; set; }
        public bool AllowAutoFit { get; set; } = true;
    }

    public class Style
    {
        internal Style(Document doc, string name, StyleType type)
        {
            Name = name; Type = type;
            Font = new Font(() => name == "Normal" ? null : doc.Styles["Normal"].Font);
        }
        public string Name { get; private set; }
        public StyleType Type { get; private set; }
        public Font Font { get; private set; }
        public StyleIdentifier StyleIdentifier
        {
            get
            {
                // As in ParagraphFormat, any name other than Normal or Heading N gives User in
                // this stub, unlike Aspose.Words, which gives each built-in style its own
                // identifier.
                if (Name.StartsWith("Heading ")) return (StyleIdentifier)int.Parse(Name.Substring(8));
                return Name == "Normal" ? StyleIdentifier.Normal : StyleIdentifier.User;
            }
        }
    }

    public class StyleCollection : IEnumerable<Style>
    {
        private readonly List<Style> _styles = new List<Style>();
        private readonly Document _doc;

        internal StyleCollection(Document doc)
        {
            _doc = doc;
            Add(StyleType.Paragraph, "Normal");
            double[] sizes = { 16, 13, 12, 11, 11, 11, 11, 11, 11 };
            for (int i = 1; i <= 9; i++)
            {
                Style h = Add(StyleType.Paragraph, "Heading " + i);
                h.Font.Bold = true; h.Font.Size = sizes[i - 1];
            }
        }

        public Style this[string name] { get { return _styles.Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); } }
        public Style this[int index] { get { return _styles[index]; } }
        public int Count { get { return _styles.Count; } }

        public Style Add(StyleType type, string name)
        {
            if (this[name] != null) throw new ArgumentException("A style with this name already exists: " + name);
            var s = new Style(_doc, name, type);
            _styles.Add(s);
            return s;
        }

        internal int IndexOf(Style s) { return _styles.IndexOf(s); }
        public IEnumerator<Style> GetEnumerator() { return _styles.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}

namespace Aspose.Words
{
    /// <summary>Unit conversions (72 points an inch).</summary>
    public static class ConvertUtil
    {
        public static double InchToPoint(double inches) { return inches * 72; }
        public static double PointToInch(double points) { return points / 72; }
    }
}
