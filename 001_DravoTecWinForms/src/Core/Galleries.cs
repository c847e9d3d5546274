/*
 * Chart types that draw nothing through the mark painter share one base class that implements
 * IGalleryType. The base returns the property flags passed in by each sealed subclass, reports one
 * series for every index and gives no attributes. The file also defines a background adornment.
 * Its Type and colour setters notify the adornment host, when one is attached, so the chart
 * redraws. Its IAdornment.Draw works out a back colour and passes it to the public Draw, which
 * fills the rectangle with a solid colour or a linear gradient. Serialization saves the type with
 * Vertical as its default, plus both colours.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Galleries
{
	/// <summary>
	/// What the galleries drawn only by the chart's renderer share: their properties, one
	/// series each, and nothing painted through the mark painter.
	/// </summary>
	public abstract class RendererGallery : IGalleryType
	{
		/// <summary>
		/// Fixed when the object is built; GetProperties returns this same value whatever index is
		/// asked for.
		/// </summary>
		readonly GalleryProp properties;

		protected RendererGallery(GalleryProp properties) { this.properties = properties; }

		void IGalleryType.Reset() { }
		int IGalleryType.GetNumSeries(int index) { return 1; }
		GalleryProp IGalleryType.GetProperties(int index) { return properties; }
		object IGalleryType.GetAttr(int index, GalleryAttribute attribute, object value, PaintMarkBase pm) { return null; }

		void IGalleryType.Paint(int index, PaintMarkBase pm, out int seriesStep, out int pointStep)
		{
			// Both steps are set to zero, so the caller is told that no series or points were
			// advanced by this painter.
			seriesStep = pointStep = 0;
		}
	}

	/// <summary>Slices of a whole, one series at a time.</summary>
	public sealed class Pie : RendererGallery
	{
		public Pie() : base(GalleryProp.OneSeries | GalleryProp.CustomLegend | GalleryProp.NoAxes) { }
	}

	/// <summary>Points placed by their X and Y values.</summary>
	public sealed class Scatter : RendererGallery
	{
		public Scatter() : base(GalleryProp.XY | GalleryProp.Marker | GalleryProp.Axis) { }
	}

	/// <summary>Values on spokes around a centre.</summary>
	public sealed class Radar : RendererGallery
	{
		public Radar() : base(GalleryProp.Polar | GalleryProp.Connected | GalleryProp.Marker) { }
	}

	/// <summary>Stacked slices of a pyramid.</summary>
	public sealed class Pyramid : RendererGallery
	{
		public Pyramid() : base(GalleryProp.OneSeries | GalleryProp.CustomLegend | GalleryProp.NoAxes) { }
	}
}

namespace DravoTec.WinForms.Adornments
{
	/// <summary>Which border of a bar a flag names.</summary>
	internal static class PaintBarFlags
	{
		/// <summary>
		/// Bottom is another name for PaintBar.Frame, so tests against either one match the same
		/// value.
		/// </summary>
		internal const PaintBar Bottom = PaintBar.Frame;
	}

	/// <summary>A background that blends the back colour into a second colour.</summary>
	public class GradientBackground : MarshalByRefObject, IAdornment, IPersistable, IBackgroundAdornment
	{
		GradientType type;
		Color colorFrom = Color.Empty, colorTo = Color.Empty;
		IAdornmentHost host;

		public GradientBackground() : this(GradientType.Vertical) { }
		public GradientBackground(GradientType type) { this.type = type; }

		public override string ToString() { return "Gradient"; }

		public GradientType Type { get { return type; } set { type = value; Dirty(); } }
		public Color ColorFrom { get { return colorFrom; } set { colorFrom = value; Dirty(); } }
		public Color ColorTo { get { return colorTo; } set { colorTo = value; Dirty(); } }

		/// <summary>
		/// Before a host is attached, the property setters only store the new value.
		/// </summary>
		void Dirty()
		{
			if (host != null)
				host.OnAdornmentDirty(false, false);
		}

		/// <summary>Fills a rectangle from one colour to the other in the gradient's direction.</summary>
		public void Draw(Graphics g, Rectangle r, Color back)
		{
			// A zero or negative size returns before any brush is made; a LinearGradientBrush
			// cannot be built on an empty rectangle.
			if (r.Width <= 0 || r.Height <= 0)
				return;
			// Empty colours fall back in a chain. For example, with both colours empty and a Navy
			// back colour, from is Navy and to is ControlPaint.LightLight(Navy).
			Color from = colorFrom.IsEmpty ? back : colorFrom;
			Color to = colorTo.IsEmpty ? System.Windows.Forms.ControlPaint.LightLight(from) : colorTo;
			if (type == GradientType.None) {
				using (SolidBrush b = new SolidBrush(from))
					g.FillRectangle(b, r);
				return;
			}
			// GradientType values that are not named here, including Vertical, produce a vertical
			// gradient.
			LinearGradientMode mode = type == GradientType.Horizontal ? LinearGradientMode.Horizontal
				: type == GradientType.ForwardDiagonal ? LinearGradientMode.ForwardDiagonal
				: type == GradientType.BackwardDiagonal ? LinearGradientMode.BackwardDiagonal
				: LinearGradientMode.Vertical;
			// The brush starts with to and ends with from. In a vertical gradient the top edge is
			// therefore the lighter default colour and the bottom edge is from.
			using (LinearGradientBrush b = new LinearGradientBrush(r, to, from, mode))
				g.FillRectangle(b, r);
		}

		AdornmentFlags IAdornment.Draw(AdornmentItem item, IGraphicsEx gx, ref Rectangle r, ref AdornmentInfo ai, ref PaintInfo pi)
		{
			// An empty back colour in the adornment info is replaced by the frame's BackColor.
			// This needs an attached host whose FrameAmbient implements IAmbientDisplay, or the
			// cast throws.
			Color back = ai.clrBack;
			if (back.IsEmpty && ai.host != null)
				back = ((IAmbientDisplay)ai.host.FrameAmbient).GetElementColor(ElementColor.BackColor);
			Draw(gx.Graphics, r, back);
			// Reports the area as painted whatever the gradient type is, even when Draw returned
			// early for an empty rectangle.
			return AdornmentFlags.Painted;
		}

		void IAdornment.RecalcLayout(AdornmentItem item, ref Rectangle rc, ref Rectangle rcItem, int zOrder) { }
		void IAdornment.GetInternalOffset(IAdornment adornment, DockArea dock, out int x, out int y) { x = y = 0; }
		AdornmentFlags IAdornment.Flags { get { return AdornmentFlags.None; } }
		IAdornmentHost IAdornment.Host { get { return host; } set { host = value; } }
		Color IAdornment.Color { get { return Color.Transparent; } set { } }
		void IDisposable.Dispose() { }

		void IPersistable.Serialize(bool saving, IPersistBase pb)
		{
			// Serialize returns the loaded or saved value, which is written back to type. Vertical
			// is the default passed for it.
			type = (GradientType)pb.Serialize("Type", type, GradientType.Vertical);
			pb.Serialize("ColorFrom", ref colorFrom);
			pb.Serialize("ColorTo", ref colorTo);
		}
	}
}
