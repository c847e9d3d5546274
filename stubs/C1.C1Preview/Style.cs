// Stand-in for ComponentOne C1Preview: styles of the render objects (font, colours,
// alignment, padding, borders, image alignment) and the enums the callers name.
// Unset ambient values (font, text colour and alignment, line spacing) come from the parent.
using System.Drawing;

namespace C1.C1Preview
{
    public enum AlignHorzEnum { Left = 0, Center = 1, Right = 2, Justify = 3, Near = Left, Far = Right }
    public enum AlignVertEnum { Top = 0, Center = 1, Bottom = 2 }
    public enum ImageAlignHorzEnum { Left = 0, Center = 1, Right = 2 }
    public enum FlowAlignEnum { Left = 0, Center = 1, Right = 2, Justify = 3 }
    public enum TextPositionEnum { Normal = 0, Subscript = 1, Superscript = 2 }
    public enum BreakEnum { None, Line, Column, Page }
    public enum SplitBehaviorEnum { Never, SplitIfNeeded, SplitIfLarge }
    public enum CellSplitBehaviorEnum { Auto, Split, Never }
    public enum TableSizingModeEnum { Auto, Fixed, Star }
    public enum StackingRulesEnum { BlockTopToBottom, BlockLeftToRight, InlineLeftToRight }
    public enum MeasurementDeviceEnum { Screen, Printer }
    public enum PageNumberingChangeModeEnum { Reset, Increment }

    /// <summary>A border line: width and colour.</summary>
    public class LineDef
    {
        public LineDef() : this(new Unit(0.5, UnitTypeEnum.Point), Color.Black) { }
        public LineDef(Unit width, Color color) { Width = width; Color = color; }
        public Unit Width { get; private set; }
        public Color Color { get; private set; }
        public static LineDef Empty { get { return new LineDef(new Unit(0, UnitTypeEnum.Point), Color.Empty); } }
        public static LineDef Default { get { return new LineDef(); } }
        internal double Pt { get { return Unit.Pt(Width, 0, 0, 0); } }
    }

    /// <summary>The four sides of a border (or of the grid lines of a table).</summary>
    public class Borders
    {
        public LineDef Top { get; set; }
        public LineDef Bottom { get; set; }
        public LineDef Left { get; set; }
        public LineDef Right { get; set; }
        public LineDef All { get { return Top; } set { Top = Bottom = Left = Right = value; } }
        internal Borders Clone() { return (Borders)MemberwiseClone(); }
    }

    /// <summary>Padding or spacing; sides never set read as zero.</summary>
    public class Offsets
    {
        private Unit _top, _bottom, _left, _right;
        public Unit Top { get { return _top ?? Zero; } set { _top = value; } }
        public Unit Bottom { get { return _bottom ?? Zero; } set { _bottom = value; } }
        public Unit Left { get { return _left ?? Zero; } set { _left = value; } }
        public Unit Right { get { return _right ?? Zero; } set { _right = value; } }
        public Unit All { get { return Top; } set { _top = _bottom = _left = _right = value; } }
        internal bool IsSet { get { return _top != null || _bottom != null || _left != null || _right != null; } }
        private static Unit Zero { get { return new Unit(0, UnitTypeEnum.Document); } }
    }

    public class ImageAlign
    {
        public ImageAlign() { KeepAspectRatio = true; }
        public ImageAlignHorzEnum AlignHorz { get; set; }
        public bool KeepAspectRatio { get; set; }
        public bool StretchHorz { get; set; }
        public bool StretchVert { get; set; }
    }

    public class Style
    {
        internal string _fontName;
        internal float? _fontSize;
        internal bool? _bold, _italic, _underline, _strikeout;
        internal Color? _textColor;
        internal AlignHorzEnum? _alignHorz;
        internal double? _lineSpacing;
        internal TextPositionEnum? _textPosition;
        private Borders _borders = new Borders();

        public string FontName { get { return _fontName ?? "Arial"; } set { _fontName = value; } }
        public float FontSize { get { return _fontSize ?? 10f; } set { _fontSize = value; } }
        public bool FontBold { get { return _bold ?? false; } set { _bold = value; } }
        public bool FontItalic { get { return _italic ?? false; } set { _italic = value; } }
        public bool FontUnderline { get { return _underline ?? false; } set { _underline = value; } }
        public bool FontStrikeout { get { return _strikeout ?? false; } set { _strikeout = value; } }
        public Color TextColor { get { return _textColor ?? Color.Black; } set { _textColor = value; } }
        public AlignHorzEnum TextAlignHorz { get { return _alignHorz ?? AlignHorzEnum.Left; } set { _alignHorz = value; } }
        public TextPositionEnum TextPosition { get { return _textPosition ?? TextPositionEnum.Normal; } set { _textPosition = value; } }
        /// <summary>Percent of the font's line height.</summary>
        public double LineSpacing { get { return _lineSpacing ?? 100; } set { _lineSpacing = value; } }

        public Font Font
        {
            get
            {
                var fs = (FontBold ? FontStyle.Bold : 0) | (FontItalic ? FontStyle.Italic : 0)
                    | (FontUnderline ? FontStyle.Underline : 0) | (FontStrikeout ? FontStyle.Strikeout : 0);
                return new Font(FontName, FontSize > 0 ? FontSize : 10f, fs, GraphicsUnit.Point);
            }
            set
            {
                if (value == null) return;
                _fontName = value.OriginalFontName ?? value.Name; _fontSize = value.SizeInPoints;
                _bold = value.Bold; _italic = value.Italic; _underline = value.Underline; _strikeout = value.Strikeout;
            }
        }

        public Color BackColor { get; set; }
        public AlignVertEnum TextAlignVert { get; set; }
        public FlowAlignEnum FlowAlign { get; set; }
        internal bool FlowAlignSet { get { return FlowAlign != FlowAlignEnum.Left; } }
        public Offsets Padding { get; } = new Offsets();
        public Offsets Spacing { get; } = new Offsets();
        public Borders Borders { get { return _borders; } set { _borders = value == null ? new Borders() : value.Clone(); } }
        public Borders GridLines { get; } = new Borders();
        public ImageAlign ImageAlign { get; } = new ImageAlign();
    }
}
