// Stand-in for DevComponents.DotNetBar: colour blends, colour scheme parts and element styles,
// used by the tab strip and the expandable panel to paint themselves.
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DevComponents.DotNetBar
{
    public enum eDotNetBarStyle { Office2007 }

    public enum eBorderType { None, SingleLine, RaisedInner }

    public enum eColorSchemePart { None, PanelBackground, PanelBackground2, BarDockedBorder, ItemText, PanelBorder, PanelText }

    /// <summary>One stop of a gradient: a colour at a position (0..1, or a percentage when above 1).</summary>
    public class BackgroundColorBlend
    {
        public BackgroundColorBlend(Color color, float position)
        {
            Color = color;
            Position = position;
        }

        public Color Color { get; set; }
        public float Position { get; set; }
    }

    public class BackgroundColorBlendCollection : Collection<BackgroundColorBlend>
    {
        public void AddRange(BackgroundColorBlend[] blends)
        {
            foreach (BackgroundColorBlend b in blends) Add(b);
        }

        /// <summary>Fills a rectangle with the blend from top to bottom; false when it holds fewer than two stops.</summary>
        internal bool Fill(Graphics g, Rectangle r)
        {
            if (Count < 2 || r.Width <= 0 || r.Height <= 0) return false;
            float last = this[Count - 1].Position;
            float scale = last > 1f ? last : 1f;
            var blend = new ColorBlend(Count);
            for (int i = 0; i < Count; i++)
            {
                blend.Colors[i] = this[i].Color;
                blend.Positions[i] = System.Math.Min(1f, this[i].Position / scale);
            }
            blend.Positions[0] = 0f;
            blend.Positions[Count - 1] = 1f;
            using (var brush = new LinearGradientBrush(new Rectangle(r.X, r.Y - 1, r.Width, r.Height + 2), Color.Black, Color.Black, 90f))
            {
                brush.InterpolationColors = blend;
                g.FillRectangle(brush, r);
            }
            return true;
        }
    }

    /// <summary>A colour given directly or by its part of the Office 2007 colour scheme.</summary>
    public class ColorEx
    {
        public Color Color { get; set; } = Color.Empty;
        public eColorSchemePart ColorSchemePart { get; set; } = eColorSchemePart.None;

        internal Color Resolve(Color fallback)
        {
            if (!Color.IsEmpty) return Color;
            switch (ColorSchemePart)
            {
                case eColorSchemePart.PanelBackground: return Color.FromArgb(227, 239, 255);
                case eColorSchemePart.PanelBackground2: return Color.FromArgb(175, 210, 255);
                case eColorSchemePart.BarDockedBorder:
                case eColorSchemePart.PanelBorder: return Color.FromArgb(101, 147, 207);
                case eColorSchemePart.ItemText:
                case eColorSchemePart.PanelText: return Color.FromArgb(21, 66, 139);
                default: return fallback;
            }
        }
    }

    /// <summary>How a panel or its title is painted.</summary>
    public class ElementStyle
    {
        public StringAlignment Alignment { get; set; } = StringAlignment.Near;
        public ColorEx BackColor1 { get; } = new ColorEx();
        public ColorEx BackColor2 { get; } = new ColorEx();
        public ColorEx BorderColor { get; } = new ColorEx();
        public ColorEx ForeColor { get; } = new ColorEx();
        public eBorderType Border { get; set; } = eBorderType.None;
        public int GradientAngle { get; set; }

        internal void Paint(Graphics g, Rectangle r, string text, Font font, Color back, Color fore)
        {
            if (r.Width <= 0 || r.Height <= 0) return;
            Color c1 = BackColor1.Resolve(back);
            Color c2 = BackColor2.Resolve(c1);
            using (var brush = new LinearGradientBrush(new Rectangle(r.X, r.Y, r.Width, r.Height + 1), c1, c2, GradientAngle))
                g.FillRectangle(brush, r);
            if (!string.IsNullOrEmpty(text))
            {
                using (var format = new StringFormat { Alignment = Alignment, LineAlignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter })
                using (var brush = new SolidBrush(ForeColor.Resolve(fore)))
                    g.DrawString(text, font, brush, r, format);
            }
            if (Border == eBorderType.SingleLine)
            {
                using (var pen = new Pen(BorderColor.Resolve(SystemColors.ControlDark)))
                    g.DrawRectangle(pen, r.X, r.Y, r.Width - 1, r.Height - 1);
            }
            else if (Border == eBorderType.RaisedInner)
            {
                System.Windows.Forms.ControlPaint.DrawBorder3D(g, r, System.Windows.Forms.Border3DStyle.RaisedInner);
            }
        }
    }
}
