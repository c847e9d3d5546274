using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Resources;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
	/// <summary>Small helpers the chart's parts share: swapping, disposing, fonts, colours, flags.</summary>
	internal static class ChartUtil
	{
		/// <summary>Swaps two values.</summary>
		internal static void Swap<T>(ref T a1, ref T a2) { T t = a1; a1 = a2; a2 = t; }

		internal static double Clamp(double value, double min, double max) { return Math.Max(min, Math.Min(max, value)); }

		/// <summary>Disposes an object when it is disposable.</summary>
		internal static void SafeDispose(object o)
		{
			IDisposable d = o as IDisposable;
			if (d != null)
				d.Dispose();
		}

		/// <summary>Disposes a font and clears the reference; a shared font is left alone.</summary>
		internal static void DisposeFont(ref Font font, bool owned)
		{
			if (font != null && owned)
				font.Dispose();
			font = null;
		}

		/// <summary>Swaps width and height.</summary>
		internal static void SwapSize(ref Size size) { size = new Size(size.Height, size.Width); }

		/// <summary>Turns a rectangle on its side (width and height swap around its top left).</summary>
		internal static void RotateRectangle(ref Rectangle rect) { rect = new Rectangle(rect.X, rect.Y, rect.Height, rect.Width); }

		/// <summary>True for the side dock areas, where bars stand vertically.</summary>
		internal static bool IsVerticalDock(DockArea dock) { return dock == DockArea.Left || dock == DockArea.Right; }
		internal static bool IsHorizontalDock(DockArea dock) { return dock == DockArea.Top || dock == DockArea.Bottom; }

		/// <summary>True for the far dock areas (right and bottom).</summary>
		internal static bool IsFarDock(DockArea dock) { return dock == DockArea.Right || dock == DockArea.Bottom; }

		/// <summary>Grows the margins that a row of the given size takes on the side the flags name.</summary>
		internal static void GetRowRect(ref Rectangle rect, RepaintFlags side, int size)
		{
			if ((side & RepaintFlags.MarginLeft) != 0) rect.X += size;
			if ((side & RepaintFlags.MarginTop) != 0) rect.Y += size;
			if ((side & RepaintFlags.MarginRight) != 0) rect.Width += size;
			if ((side & RepaintFlags.MarginBottom) != 0) rect.Height += size;
		}

		internal static int MulDiv(int value, int numerator, int denominator)
		{
			return denominator == 0 ? 0 : (int)Math.Round((long)value * numerator / (double)denominator);
		}

		internal static Color ApplyAlpha(byte alpha, Color color) { return color.IsEmpty ? color : Color.FromArgb(alpha, color); }

		/// <summary>A colour made lighter (positive) or darker (negative) by a fraction.</summary>
		internal static Color ChangeBrightness(Color color, float amount)
		{
			if (amount == 0f)
				amount = color.GetBrightness() > 0.5f ? -0.3f : 0.3f;
			Func<int, int> f = c => amount > 0 ? (int)(c + (255 - c) * amount) : (int)(c * (1 + amount));
			return Color.FromArgb(color.A, f(color.R), f(color.G), f(color.B));
		}

		internal static Color DimColor(int percent, Color color)
		{
			return Color.FromArgb(color.A, color.R * percent / 100 + 255 * (100 - percent) / 100, color.G * percent / 100 + 255 * (100 - percent) / 100, color.B * percent / 100 + 255 * (100 - percent) / 100);
		}

		internal static void GetShadowColors(Color back, out Color dark, out Color light)
		{
			dark = ControlPaint.Dark(back);
			light = ControlPaint.Light(back);
		}

		/// <summary>The colour a border effect gives a series colour.</summary>
		internal static Color GetBorderEffectColor(BorderEffect effect, Color color)
		{
			switch (effect) {
				case BorderEffect.Dark: return ControlPaint.Dark(color);
				case BorderEffect.Opposite: return Color.FromArgb(color.A, 255 - color.R, 255 - color.G, 255 - color.B);
				default: return color;
			}
		}

		internal static bool IsHighContrast() { return SystemInformation.HighContrast; }

		/// <summary>Fills a rectangle with a background adornment, or a plain colour without one.</summary>
		internal static void DrawBackground(IGraphicsEx gx, ref Rectangle rect, IAdornment background, Color color)
		{
			if (background != null) {
				background.Draw(gx.Graphics, rect, color);
				return;
			}
			if (color.IsEmpty || color.A == 0)
				return;
			using (SolidBrush b = new SolidBrush(color))
				gx.FillRectangle(b, rect);
		}

		internal static Rectangle AdjustRect(Graphics graphics, Rectangle rect, bool enabled) { return rect; }

		/// <summary>Places a block of a size in a rectangle by the alignments.</summary>
		internal static Rectangle AlignRectangle(ref Rectangle r, ref Size size, StringAlignment align, StringAlignment lineAlign, bool vertical, bool rightToLeft)
		{
			int x = align == StringAlignment.Near ? r.X : align == StringAlignment.Center ? r.X + (r.Width - size.Width) / 2 : r.Right - size.Width;
			int y = lineAlign == StringAlignment.Near ? r.Y : lineAlign == StringAlignment.Center ? r.Y + (r.Height - size.Height) / 2 : r.Bottom - size.Height;
			return new Rectangle(x, y, size.Width, size.Height);
		}

		internal static Rectangle GetTextBounds(ref Rectangle rc, ref Size size, StringAlignment align, StringAlignment lineAlign, bool horizontal, bool rightToLeft)
		{
			return AlignRectangle(ref rc, ref size, align, lineAlign, !horizontal, rightToLeft);
		}

		internal static short GetSideOffset(int side, int width, int sideBySide)
		{
			return (short)(sideBySide <= 0 ? 0 : side * width / sideBySide);
		}

		/// <summary>The depth of a series in a 3D view.</summary>
		internal static int GetSeriesDepth(int depth, int series, int seriesCount)
		{
			return seriesCount <= 0 ? 0 : depth * series / seriesCount;
		}

		internal static double DateToValue(DateTime date) { return date.ToOADate(); }
		internal static double GetValueFromDate(DateTime date) { return date.ToOADate(); }
		internal static DateTime GetDateFromValue(double value) { return DateTime.FromOADate(value); }
		internal static double FromSDateTime(DateTime date) { return date.ToOADate(); }

		/// <summary>The legend text as an info string shows it.</summary>
		internal static string FormatLegendText(CultureInfo culture, string text, GetInfoStringFlag flag) { return text; }

		/// <summary>Reads or writes one flag bit as a named boolean.</summary>
		internal static uint UpdateStyleAttribute(IPersistBase persist, string name, uint flags, uint bit, bool defaultValue, bool omitDefault)
		{
			bool value = (flags & bit) != 0;
			persist.Serialize(name, ref value, defaultValue);
			return value ? flags | bit : flags & ~bit;
		}

		internal static uint SerializeFlag(IPersistBase persist, string name, uint flags, int bit, bool defaultValue, bool omitDefault)
		{
			return UpdateStyleAttribute(persist, name, flags, (uint)bit, defaultValue, omitDefault);
		}

		/// <summary>Lets the user pick a font; cancel leaves the font as it was.</summary>
		internal static Font EditFont(Font font, ref bool handled)
		{
			using (FontDialog dlg = new FontDialog()) {
				dlg.Font = font;
				handled = true;
				return dlg.ShowDialog() == DialogResult.OK ? dlg.Font : font;
			}
		}

		internal static void DrawPaletteItem(Graphics g, Rectangle bounds, string text, bool selected)
		{
			using (Brush back = new SolidBrush(selected ? SystemColors.Highlight : SystemColors.Window))
				g.FillRectangle(back, bounds);
			using (Brush fore = new SolidBrush(selected ? SystemColors.HighlightText : SystemColors.WindowText))
				g.DrawString(text, Control.DefaultFont, fore, bounds);
		}

		/// <summary>Puts an enhanced metafile on the clipboard; there is no clipboard for it here.</summary>
		internal static bool CopyMetafileToClipboard(Control owner, int format, IntPtr handle) { return false; }

		internal static DrawItemCmdEventArgs AdjustDrawItemEventArgs(DrawItemEventArgs e, object commands, int item)
		{
			return new DrawItemCmdEventArgs(e.Graphics, e.Font, e.Bounds, item, (e.State & DrawItemState.Selected) != 0 ? DrawItemCmdState.Selected : DrawItemCmdState.Default, e.Index, 0);
		}

		internal static MeasureItemCmdEventArgs AdjustMeasureItemEventArgs(MeasureItemEventArgs e, object commands, int item, int index)
		{
			return new MeasureItemCmdEventArgs(e.Graphics, Control.DefaultFont, item, index);
		}

		internal static byte[] GetResourceObject(ResourceSet rs, string name, bool required)
		{
			return rs == null ? null : rs.GetObject(name) as byte[];
		}
	}
}
