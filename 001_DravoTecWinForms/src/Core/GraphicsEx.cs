/*
 * Wraps a GDI+ Graphics so the chart's parts draw through one IGraphicsEx surface. Almost every
 * drawing call is forwarded unchanged. The wrapper also keeps a smoothing setting, which it turns
 * into the Graphics' SmoothingMode and TextRenderingHint. It can measure text even with no
 * Graphics, by using a temporary one-pixel bitmap. Whether Dispose also disposes the wrapped
 * Graphics is set once in the constructor.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// The drawing surface the chart's parts paint on: a thin layer over GDI+ Graphics that
	/// keeps the smoothing the chart asked for and the object being drawn.
	/// </summary>
	public class GraphicsEx : IGraphicsEx, IDisposable
	{
		Graphics graphics;
		/// <summary>
		/// When true, Dispose releases the wrapped Graphics; when false, the caller keeps ownership
		/// of it.
		/// </summary>
		readonly bool owns;
		SmoothFlags smooth;

		public GraphicsEx(Graphics graphics) : this(graphics, false) { }

		public GraphicsEx(Graphics graphics, bool owns)
		{
			this.graphics = graphics;
			this.owns = owns;
		}

		/// <summary>
		/// Replacing the Graphics does not dispose the old one and does not change owns. It also
		/// does not apply the stored Smooth value to the new object.
		/// </summary>
		public Graphics Graphics { get { return graphics; } set { graphics = value; } }
		public object CurrentObject { get; set; }
		public GraphicsExCaps Caps { get { return GraphicsExCaps.HasNativeLineCap | GraphicsExCaps.HasNativeLineJoin; } }

		public SmoothFlags Smooth
		{
			get { return smooth; }
			set {
				// The flag is stored even when there is no Graphics yet, but it is applied only to
				// the Graphics present at this moment.
				smooth = value;
				if (graphics != null) {
					// Any value other than None turns on anti-aliasing for both shapes and text;
					// None returns both settings to their defaults.
					graphics.SmoothingMode = value == SmoothFlags.None ? SmoothingMode.Default : SmoothingMode.AntiAlias;
					graphics.TextRenderingHint = value == SmoothFlags.None ? System.Drawing.Text.TextRenderingHint.SystemDefault : System.Drawing.Text.TextRenderingHint.AntiAlias;
				}
			}
		}

		public Region Clip
		{
			get { return graphics.Clip; }
			// Assigning null resets the clip to the unlimited region instead of passing null to
			// GDI+.
			set { if (value == null) graphics.ResetClip(); else graphics.Clip = value; }
		}

		public SizeF MeasureString(string text, Font font)
		{
			// With no surface, text is measured on a temporary 1×1 bitmap that is disposed
			// straight afterwards.
			if (graphics == null) {
				using (Bitmap b = new Bitmap(1, 1))
				using (Graphics g = Graphics.FromImage(b))
					return g.MeasureString(text ?? string.Empty, font);
			}
			// Null text is measured as an empty string.
			return graphics.MeasureString(text ?? string.Empty, font);
		}

		/// <summary>
		/// Rounds up, so a font height of 13.2 pixels gives 14.
		/// </summary>
		public int GetFontHeight(Font font) { return (int)Math.Ceiling(font.GetHeight(graphics)); }
		public void FillRectangle(SolidBrush brush, Rectangle rect) { graphics.FillRectangle(brush, rect); }
		public void FillRectangle(Brush brush, Rectangle rect) { graphics.FillRectangle(brush, rect); }
		public void FillRectangle(Brush brush, int x, int y, int w, int h) { graphics.FillRectangle(brush, x, y, w, h); }
		/// <summary>
		/// An empty array draws nothing and is never handed to GDI+.
		/// </summary>
		public void FillRectangles(Brush brush, Rectangle[] rects) { if (rects.Length > 0) graphics.FillRectangles(brush, rects); }
		public void DrawRectangle(Pen pen, int x, int y, int w, int h) { graphics.DrawRectangle(pen, x, y, w, h); }
		public void DrawLine(Pen pen, int x1, int y1, int x2, int y2) { graphics.DrawLine(pen, x1, y1, x2, y2); }
		public void FillPolygon(Brush brush, Point[] points) { graphics.FillPolygon(brush, points); }
		public void FillPath(Brush brush, GraphicsPath path) { graphics.FillPath(brush, path); }
		public void DrawPath(Pen pen, GraphicsPath path) { graphics.DrawPath(pen, path); }
		public void DrawCurve(Pen pen, Point[] points, int offset, int segments, float tension) { graphics.DrawCurve(pen, points, offset, segments, tension); }
		public void DrawImage(Image image, int x, int y) { graphics.DrawImage(image, x, y); }
		public void DrawImage(Image image, RectangleF rect) { graphics.DrawImage(image, rect); }
		/// <summary>
		/// The source rectangle is read in pixels, and the cut-out part is drawn at x, y.
		/// </summary>
		public void DrawImage(Image image, int x, int y, Rectangle src) { graphics.DrawImage(image, x, y, src, GraphicsUnit.Pixel); }

		public void DrawImage(Image image, Rectangle dest, int srcX, int srcY, int srcWidth, int srcHeight, GraphicsUnit unit, ImageAttributes attributes)
		{
			graphics.DrawImage(image, dest, srcX, srcY, srcWidth, srcHeight, unit, attributes);
		}

		public void DrawString(string text, Font font, Brush brush, Rectangle rect, StringFormat format) { graphics.DrawString(text, font, brush, rect, format); }
		public void DrawString(string text, Font font, Brush brush, RectangleF rect, StringFormat format) { graphics.DrawString(text, font, brush, rect, format); }
		public void DrawString(string text, Font font, Brush brush, int x, int y, StringFormat format) { graphics.DrawString(text, font, brush, x, y, format); }

		/// <summary>Draws a toolbar command as its text in a button face.</summary>
		public void RenderToolBarCommand(object id, IUIObject uiObject, Rectangle rect)
		{
			// Draws a normal-state raised button face filling rect; no text is drawn here.
			System.Windows.Forms.ControlPaint.DrawButton(graphics, rect, System.Windows.Forms.ButtonState.Normal);
		}

		public void Dispose()
		{
			// A GraphicsEx built without owns leaves the Graphics untouched.
			if (owns && graphics != null)
				graphics.Dispose();
		}
	}
}
