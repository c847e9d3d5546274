// Members of the chart's partial classes (Axis, MarkHitDetector, RandomDataProvider, PaintXP)
// that their shipped parts call and do not hold.
using System;
using System.Collections;
using System.Reflection;
using System.Resources;
using System.IO;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms
{
	public abstract partial class Axis
	{
		public int GetDistance(int num3, int currentPoint) { return default(int); }
		public bool IsZeroVisible() { return default(bool); }
		public int ValueToPixel(double value) { return default(int); }
		public void GetValueRange(out double min, out double max, bool p2) { min = default(double); max = default(double); }
		/// <summary>The lowest value the axis shows; NaN until set (then the data decide).</summary>
		public double Min
		{
			// The field holds double.MaxValue to mean "unset", so an axis that was never given a
			// minimum reads back as NaN. Storing double.MaxValue itself also reads back as NaN.
			get { return minSetting == double.MaxValue ? double.NaN : minSetting; }
			// NaN is stored as the unset marker, so assigning NaN clears the minimum. Any other
			// value is kept as given, even one above Max. Both the scale and the layout are then
			// marked for repainting.
			set { minSetting = double.IsNaN(value) ? double.MaxValue : value; Repaint(RepaintFlags.Scale | RepaintFlags.Layout); }
		}

		/// <summary>The highest value the axis shows; NaN until set (then the data decide).</summary>
		public double Max
		{
			// The maximum's unset marker is -double.MaxValue, the opposite end from Min's, so an
			// unset Max and an unset Min never hold the same value.
			get { return maxSetting == -double.MaxValue ? double.NaN : maxSetting; }
			// As with Min, NaN clears the setting and any other value is stored unchanged before
			// the scale and layout repaint.
			set { maxSetting = double.IsNaN(value) ? -double.MaxValue : value; Repaint(RepaintFlags.Scale | RepaintFlags.Layout); }
		}
		public double PixelToValue(int pixel) { return default(double); }
		public Pane Pane { get; set; }
		public bool IsY() { return default(bool); }
		public ValueFormat LabelsFormat { get { return labelsFormat; } }
		public int DistanceToPixel(double pos) { return default(int); }
		/// <summary>
		/// Returns the same labelsFormat object that LabelsFormat exposes.
		/// </summary>
		internal ValueFormat GetFormatter() { return labelsFormat; }
		public Pane GetPane() { return default(Pane); }
		public bool ShouldPaint() { return default(bool); }
		internal void b(MarkHitDetector detector, Rectangle[] rects, ref AxisPaintInfo axisPaintInfo) { }
		public Color TextColor { get; set; }
		public void Reset() { }
		public void ClearText() { }
		public bool YAxis { get; set; }
		public int ValueToPixel(ScaleInfoBase scaleInfo, double yPoint) { return default(int); }
		public double CurrentStep { get; set; }
		public ValueFormat GetDataFormat() { return default(ValueFormat); }
		public double ToLogValue(double min) { return default(double); }
		/// <summary>The value at a pixel of the plot (the scale's own coordinates).</summary>
		internal double PixelToValue(ScaleInfoBase scaleInfo, int pixel) { return PixelToValue(pixel); }

		/// <summary>Which side of the plot the axis stands on.</summary>
		public AxisPosition Position
		{
			get { return axisPosition; }
			// Unlike Min and Max, only Layout is flagged here, not Scale.
			set { axisPosition = value; Repaint(RepaintFlags.Layout); }
		}

		/// <summary>Whether the scale always takes in zero.</summary>
		public bool ForceZero
		{
			// ForceZero has no field of its own; it is one bit of Style, and reading it tests that
			// bit.
			get { return (Style & AxisStyles.ForceZero) != 0; }
			// Setting ORs the bit in or masks it out, leaving every other style bit as it was, and
			// writes the result back through the Style property.
			set { Style = value ? Style | AxisStyles.ForceZero : Style & ~AxisStyles.ForceZero; }
		}

		/// <summary>The axis title's text, without creating a title.</summary>
		internal string TitleText { get { return title == null ? null : title.Text; } }

		/// <summary>
		/// The title is made on first read and then kept, so this getter never returns null.
		/// TitleText reads the text without creating one.
		/// </summary>
		public Title Title
		{
			get {
				if (title == null) {
					// The new title is given the axis's Ambient before it is stored, so no caller
					// ever gets a title without one.
					title = new Title();
					((IRequiresAmbient)title).SetAmbient(Ambient);
				}
				return title;
			}
		}

		/// <summary>
		/// Of the UI values, only Color is answered, with the boxed TextColor; every other value
		/// gives null.
		/// </summary>
		object IUIObject.GetValue(UIValue value) { return value == UIValue.Color ? (object)TextColor : null; }
		public AxisPaintInfo PreparePaintInfo(ScaleInfoBase scaleInfo, IGraphicsEx gx, bool show3D, Rectangle[] rects) { return default(AxisPaintInfo); }
		internal AxisPaint HitTestArea(MarkHitDetector detector, ref AxisPaintInfo axisPaintInfo, ref AxisSection section) { return default(AxisPaint); }
		internal HighlightState ApplyHighlightColors(MarkHitDetector detector, ref Color labelColor, ref Color interlacedColor) { return default(HighlightState); }
		internal int GetLabelTextStyle(MarkHitDetector detector, Rectangle[] rects, ref AxisPaintInfo axisPaintInfo, out DrawTextStyles drawTextStyle) { drawTextStyle = DrawTextStyles.None; return 0; }
		public Size ComputeLabelSize(double labelSize, bool clipped, bool bHorz, bool useTwoLevels, Size szLabel) { return default(Size); }
		public Rectangle GetLabelRect(StringAlignment alignment, StringAlignment lineAlignment, Size size) { return default(Rectangle); }
		/// <summary>
		/// Reports the Min and Max settings, so an end that was never set comes out as NaN; the
		/// view flag is not used.
		/// </summary>
		internal void GetLimits(out double minValue, out double maxValue, bool view) { minValue = Min; maxValue = Max; }
		internal void PaintGridAndLabels(MarkHitDetector detector, Rectangle[] rects, RepaintFlags repaint, AxisPaint paint, ref SectionAttributes attributes, ref AxisPaintInfo axisPaintInfo, double minValue, double maxValue) { }
		internal void a(MarkHitDetector detector, ref AxisPaintInfo axisPaintInfo, ref SectionAttributes attributes, int xAct, int yAct) { }
		public void a(Rectangle[] rects, ref AxisPaintInfo axisPaintInfo) { }
		internal void PaintTitle(MarkHitDetector detector, Rectangle paintRect, ref AxisPaintInfo axisPaintInfo, HighlightState highlightState) { }
		internal void FinishPaint(MarkHitDetector detector, AxisPaint paint, ref AxisPaintInfo axisPaintInfo) { }
	}
}

namespace DravoTec.WinForms
{
	internal sealed partial class MarkHitDetector
	{
		internal MarkHitDetector(Chart chart, IGraphicsEx gx)
		{
			// The chart, the graphics and whatever chart.ScaleInfo returns at this moment are kept
			// for the detector's lifetime.
			m_chart = chart;
			m_gx = gx;
			m_scaleInfo = chart.ScaleInfo;
		}
	}
}

namespace DravoTec.WinForms.Internal
{
	public sealed partial class PaintXP
	{
		public void SyncSystem(bool p0, CommandStyles style) { }
	}
}
