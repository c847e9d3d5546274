/*
 * Paints a chart into a Graphics within given bounds and records where each object landed. Render
 * fills the background, takes strips for titles and then the legend from a shrinking area, and
 * picks one of three drawing paths by the chart-wide gallery: pie, doughnut or pyramid; radar; or
 * axes with series. The notice is drawn last, over everything. Each drawn object is appended to
 * the shared hits list, which Render clears first, and HitTest scans it, rendering offscreen first
 * when asked about a size other than the last one rendered. Per-series settings come from
 * chart.Series, and series past its count fall back to chart.AllSeries.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// The chart's plain renderer: draws the background, titles, legend, axes and each series
	/// in its gallery from the chart's data, and remembers where it drew each object so that
	/// hit tests can name it.
	/// </summary>
	internal sealed class ChartRenderer
	{
		/// <summary>
		/// Inset around the whole bounds, and the gap kept between the legend and the plot.
		/// </summary>
		const int Margin = 8;
		/// <summary>
		/// Only used as spacing between the plot's edges and the axis labels; no tick marks are
		/// drawn.
		/// </summary>
		const int TickLength = 4;

		/// <summary>
		/// Fallback colours for PaletteColor when the chart's palette gives an empty colour; the
		/// index wraps modulo the 12 entries, so index 12 repeats index 0.
		/// </summary>
		static readonly Color[] DefaultColors = {
			Color.FromArgb(79, 129, 189), Color.FromArgb(192, 80, 77), Color.FromArgb(155, 187, 89),
			Color.FromArgb(128, 100, 162), Color.FromArgb(75, 172, 198), Color.FromArgb(247, 150, 70),
			Color.FromArgb(44, 77, 117), Color.FromArgb(119, 44, 42), Color.FromArgb(95, 117, 48),
			Color.FromArgb(77, 59, 98), Color.FromArgb(39, 106, 124), Color.FromArgb(182, 87, 8)
		};

		/// <summary>An area the renderer drew an object in.</summary>
		sealed class HitArea
		{
			/// <summary>
			/// When set, Path takes precedence over Rect; pie slices and pyramid bands use it
			/// because their shapes are not rectangles.
			/// </summary>
			internal GraphicsPath Path;
			internal Rectangle Rect;
			internal IHitTestElement Element;

			internal bool Contains(int x, int y)
			{
				return Path != null ? Path.IsVisible(x, y) : Rect.Contains(x, y);
			}
		}

		/// <summary>The plot area as a hit test names it.</summary>
		sealed class PlotElement : IHitTestElement
		{
			/// <summary>
			/// Plot hits carry no context data, and because this type is not an IHighlightObject,
			/// ChartHost's highlight test always answers false for the plot.
			/// </summary>
			public HitType HitType { get { return HitType.Plot; } }
			public object ContextData { get { return null; } }
		}

		readonly Chart chart;
		/// <summary>
		/// HitArea entries in drawing order; HitTest depends on that order.
		/// </summary>
		readonly ArrayList hits = new ArrayList();
		Rectangle plot;
		/// <summary>
		/// Size of the bounds last rendered, which HitTest compares against the size it is asked
		/// about.
		/// </summary>
		Size lastSize;

		internal ChartRenderer(Chart chart) { this.chart = chart; }

		/// <summary>The plot area of the last rendering.</summary>
		internal Rectangle PlotArea { get { return plot; } }

		#region Rendering

		internal void Render(Graphics g, Rectangle bounds)
		{
			// Clearing first keeps hit areas from an earlier rendering from answering for objects
			// that have moved.
			hits.Clear();
			lastSize = bounds.Size;
			g.SmoothingMode = SmoothingMode.AntiAlias;
			using (Brush back = new SolidBrush(chart.BackColor))
				g.FillRectangle(back, bounds);

			// For example, bounds of 400x300 leave an area of 384x284 starting at (8,8); titles
			// and legend then cut into it through ref.
			Rectangle area = Rectangle.Inflate(bounds, -Margin, -Margin);
			DrawTitles(g, ref area);
			DrawLegend(g, ref area);
			// The plot stays at the remaining area when nothing else is drawn, e.g. with zero
			// series or zero points; each drawing path narrows it further.
			plot = area;

			DataValues data = chart.Data;
			Gallery gallery = chart.AllSeries.Gallery;
			if (data.Series > 0 && data.Points > 0) {
				if (gallery == Gallery.Pie || gallery == Gallery.Doughnut || gallery == Gallery.Pyramid)
					DrawPie(g, area, gallery);
				else if (gallery == Gallery.Radar)
					DrawRadar(g, area);
				else
					DrawAxesAndSeries(g, area);
			}
			// Drawn after all else so that it covers the rendering.
			DrawNotice(g, bounds);
		}

		/// <summary>While the chart has no licence, its notice covers the rendering.</summary>
		void DrawNotice(Graphics g, Rectangle bounds)
		{
			LicenseChecker license = chart.License;
			if (license == null || !license.ShowNotice)
				return;
			string text = chart.GetStringFromTable(chart.CheckLicense(out string extra));
			using (Font f = new Font(FontFamily.GenericSansSerif, 9f, FontStyle.Bold))
			using (Brush b = new SolidBrush(Color.FromArgb(200, Color.White)))
			using (Brush fore = new SolidBrush(Color.DarkRed)) {
				SizeF size = g.MeasureString(text, f);
				// The box is right-aligned 2 pixels from the edge and its width is clamped so it
				// stays inside bounds.
				float w = Math.Min(bounds.Width - 4, size.Width + 8);
				RectangleF r = new RectangleF(bounds.Right - w - 2, bounds.Top + 2, w, size.Height + 2);
				g.FillRectangle(b, r);
				g.DrawString(text, f, fore, r.X + 4, r.Y + 1);
			}
		}

		void DrawTitles(Graphics g, ref Rectangle area)
		{
			// Each non-empty title takes a full-width strip at the top, and the area moves down by
			// its text height plus 4 pixels.
			foreach (TitleDockable title in chart.Titles) {
				if (string.IsNullOrEmpty(title.Text))
					continue;
				Font font = title.Font ?? chart.Font;
				// Measured wrapped to the area width, so a long title takes several lines of
				// height.
				Size size = Size.Ceiling(g.MeasureString(title.Text, font, area.Width));
				Rectangle r = new Rectangle(area.Left, area.Top, area.Width, size.Height);
				using (StringFormat sf = new StringFormat { Alignment = title.Alignment, LineAlignment = StringAlignment.Center })
				using (Brush b = new SolidBrush(title.TextColor.IsEmpty ? chart.ForeColor : title.TextColor))
					g.DrawString(title.Text, font, b, r, sf);
				hits.Add(new HitArea { Rect = r, Element = title });
				area.Y += size.Height + 4;
				area.Height -= size.Height + 4;
			}
		}

		/// <summary>The legend's entries: the series, or the points of a one-series gallery.</summary>
		ArrayList LegendItems()
		{
			// Each entry is an object[] of label text and colour; pie-like or MultipleColors
			// charts list the points with series 0's point colours, otherwise only visible series
			// are listed.
			ArrayList items = new ArrayList();
			DataValues data = chart.Data;
			Gallery gallery = chart.AllSeries.Gallery;
			if (gallery == Gallery.Pie || gallery == Gallery.Doughnut || gallery == Gallery.Pyramid || chart.AllSeries.MultipleColors) {
				for (int p = 0; p < data.Points; p++)
					items.Add(new object[] { PointLabel(p), PointColor(0, p) });
			}
			else {
				for (int s = 0; s < data.Series; s++)
					if (SeriesVisible(s))
						items.Add(new object[] { SeriesText(s), SeriesColor(s) });
			}
			return items;
		}

		void DrawLegend(Graphics g, ref Rectangle area)
		{
			LegendBox legend = chart.LegendBox;
			if (legend == null || !legend.Visible)
				return;
			ArrayList items = LegendItems();
			if (items.Count == 0)
				return;
			Font font = legend.Font ?? chart.Font;
			// Swatches are squares as tall as one line of the font; each row adds 4 pixels.
			int swatch = (int)font.GetHeight(g);
			int itemHeight = swatch + 4;
			int width = 0;
			// All cells share the widest label's width plus the swatch and 12 pixels of padding.
			foreach (object[] item in items)
				width = Math.Max(width, (int)g.MeasureString((string)item[0], font).Width + swatch + 12);
			// Only Left and Right docks stack items vertically; any other dock is laid out in
			// rows, at the top for Top and at the bottom otherwise.
			bool vertical = legend.Dock == DockArea.Left || legend.Dock == DockArea.Right;
			Rectangle r;
			if (vertical) {
				// A side legend is capped at a third of the area width and is centred vertically;
				// the area loses its width plus Margin.
				width = Math.Min(width, area.Width / 3);
				int height = Math.Min(area.Height, items.Count * itemHeight + 4);
				r = new Rectangle(legend.Dock == DockArea.Left ? area.Left : area.Right - width, area.Top + (area.Height - height) / 2, width, height);
				if (legend.Dock == DockArea.Left)
					area.X += width + Margin;
				area.Width -= width + Margin;
			}
			else {
				// Cells per row is the area width divided by the cell width, at least 1; rows use
				// ceiling division. E.g. area 384 wide and cells 100 wide give 3 per row, so 7
				// items need 3 rows.
				int perRow = Math.Max(1, area.Width / Math.Max(1, width));
				int rows = (items.Count + perRow - 1) / perRow;
				int height = rows * itemHeight + 4;
				r = new Rectangle(area.Left, legend.Dock == DockArea.Top ? area.Top : area.Bottom - height, area.Width, height);
				if (legend.Dock == DockArea.Top)
					area.Y += height + Margin;
				area.Height -= height + Margin;
			}
			using (Brush text = new SolidBrush(legend.TextColor.IsEmpty ? chart.ForeColor : legend.TextColor)) {
				int x = r.Left + 2, y = r.Top + 2;
				foreach (object[] item in items) {
					// Wraps when the next cell would pass the right edge, but never at a row's
					// start, so a cell wider than the legend still draws.
					if (!vertical && x + width > r.Right && x > r.Left + 2) {
						x = r.Left + 2;
						y += itemHeight;
					}
					using (Brush b = new SolidBrush((Color)item[1]))
						g.FillRectangle(b, x, y + 2, swatch, swatch);
					g.DrawString((string)item[0], font, text, x + swatch + 4, y);
					if (vertical)
						y += itemHeight;
					else
						x += width;
				}
			}
			// The whole legend box answers hit tests as the legend, not per entry.
			hits.Add(new HitArea { Rect = r, Element = legend });
		}

		#endregion

		#region Axes and series

		/// <summary>
		/// Works out the value range and step, reserves room for axis titles and labels, fixes the
		/// plot rectangle, draws grid and labels, then each visible series in its own gallery,
		/// recording hit areas along the way.
		/// </summary>
		void DrawAxesAndSeries(Graphics g, Rectangle area)
		{
			DataValues data = chart.Data;
			AxisX axisX = chart.AxisX;
			AxisY axisY = chart.AxisY;
			Stacked stacked = chart.AllSeries.Stacked;
			// Series that turn their own stacking off leave the stack; when none stacks, none do.
			bool anyStacked = false;
			for (int s = 0; s < data.Series; s++)
				anyStacked |= s >= chart.Series.Count || !chart.Series[s].HasAttribute(AttributeCode.Stacked)
					|| chart.Series[s].Stacked != Stacked.No;
			if (!anyStacked)
				stacked = Stacked.No;
			// X values position points only for scatter and bubble galleries with X data;
			// otherwise points sit in category slots.
			bool xy = data.X.HasData && (chart.AllSeries.Gallery == Gallery.Scatter || chart.AllSeries.Gallery == Gallery.Bubble);
			// Gantt always lays out horizontally.
			bool horizontal = chart.AllSeries.Horizontal || chart.AllSeries.Gallery == Gallery.Gantt;

			double min, max;
			// Axis Min and Max override the data range; only the ends left automatic are rounded
			// outward to the step. E.g. bar data from 3 to 47 gives min 0 (bars force zero) and
			// step NiceStep(47) = 10, so max becomes ceil(4.7)*10 = 50.
			ValueRange(stacked, out min, out max);
			if (!double.IsNaN(axisY.Min))
				min = axisY.Min;
			if (!double.IsNaN(axisY.Max))
				max = axisY.Max;
			// Keeps max above min so toPixel never divides by zero.
			if (max <= min)
				max = min + 1;
			double step = axisY.Step > 0 ? axisY.Step : NiceStep(max - min);
			if (double.IsNaN(axisY.Min))
				min = Math.Floor(min / step) * step;
			if (double.IsNaN(axisY.Max))
				max = Math.Ceiling(max / step) * step;
			if (max <= min)
				max = min + step;

			Font font = axisY.Font ?? chart.Font;
			ValueFormat format = axisY.LabelsFormat;
			int labelWidth = 0;
			// The loop bound of max plus half a step lets floating-point drift still include the
			// gridline at max.
			for (double v = min; v <= max + step / 2; v += step)
				labelWidth = Math.Max(labelWidth, (int)g.MeasureString(format.FormatNumber(v), font).Width);
			int labelHeight = (int)font.GetHeight(g) + 2;

			// Axis titles take a line outside the labels: the Y title turned on its side.
			string yTitle = axisY.TitleText, xTitle = axisX.TitleText;
			using (Brush titleBrush = new SolidBrush(chart.ForeColor)) {
				if (!string.IsNullOrEmpty(yTitle)) {
					int h = (int)font.GetHeight(g) + 2;
					GraphicsState state = g.Save();
					// Translates to the left middle and turns -90 degrees so the Y title reads
					// bottom to top; the area then moves right by one line.
					g.TranslateTransform(area.Left, area.Top + area.Height / 2f);
					g.RotateTransform(-90);
					using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center })
						g.DrawString(yTitle, font, titleBrush, 0, 0, sf);
					g.Restore(state);
					area.X += h;
					area.Width -= h;
				}
				if (!string.IsNullOrEmpty(xTitle)) {
					int h = (int)font.GetHeight(g) + 2;
					using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center })
						g.DrawString(xTitle, font, titleBrush, area.Left + area.Width / 2f, area.Bottom - h, sf);
					area.Height -= h;
				}
			}

			// Upright charts reserve value labels on the left, category labels below, and half a
			// label height on top so the top label is not clipped; horizontal charts reserve the
			// widest category label on the left and half a value label on the right.
			Rectangle p = area;
			if (!horizontal) {
				p.X += labelWidth + TickLength + 2;
				p.Width -= labelWidth + TickLength + 2;
				p.Height -= labelHeight + TickLength;
				p.Y += labelHeight / 2;
				p.Height -= labelHeight / 2;
			}
			else {
				int xLabelWidth = 0;
				for (int i = 0; i < data.Points; i++)
					xLabelWidth = Math.Max(xLabelWidth, (int)g.MeasureString(PointLabel(i), font).Width);
				p.X += xLabelWidth + TickLength + 2;
				p.Width -= xLabelWidth + TickLength + 2 + labelWidth / 2;
				p.Height -= labelHeight + TickLength;
			}
			// If the plot would be empty, neither axes nor series are drawn and the plot keeps the
			// earlier area.
			if (p.Width <= 0 || p.Height <= 0)
				return;
			plot = p;

			using (Brush plotBack = new SolidBrush(chart.PlotAreaColor))
				g.FillRectangle(plotBack, p);

			// Linear map of a value onto the plot; upright charts subtract from Bottom because
			// pixel y grows downward. E.g. min 0, max 50, Bottom 300, Height 200: a value of 25
			// maps to y 200.
			Func<double, float> toPixel = v => horizontal
				? (float)(p.Left + (v - min) / (max - min) * p.Width)
				: (float)(p.Bottom - (v - min) / (max - min) * p.Height);

			// Value grid and labels.
			using (Pen grid = new Pen(Color.FromArgb(64, chart.ForeColor)))
			using (Brush text = new SolidBrush(axisY.TextColor.IsEmpty ? chart.ForeColor : axisY.TextColor))
			using (StringFormat sf = new StringFormat { Alignment = horizontal ? StringAlignment.Center : StringAlignment.Far, LineAlignment = horizontal ? StringAlignment.Near : StringAlignment.Center }) {
				for (double v = min; v <= max + step / 2; v += step) {
					float px = toPixel(v);
					// OnGetAxisLabel receives the formatted text and the value and returns the
					// text actually drawn.
					string label = chart.OnGetAxisLabel(axisY, format.FormatNumber(v), v);
					if (horizontal) {
						if (axisY.Grids.Major.Visible)
							g.DrawLine(grid, px, p.Top, px, p.Bottom);
						g.DrawString(label, font, text, px, p.Bottom + TickLength, sf);
					}
					else {
						if (axisY.Grids.Major.Visible)
							g.DrawLine(grid, p.Left, px, p.Right, px);
						g.DrawString(label, font, text, p.Left - TickLength - 1, px, sf);
					}
				}
			}
			// The Y axis answers for the strip holding its labels: left of the plot when upright,
			// below it when horizontal.
			hits.Add(new HitArea { Rect = horizontal ? new Rectangle(p.Left, p.Bottom, p.Width, labelHeight + TickLength) : new Rectangle(area.Left, p.Top, p.Left - area.Left, p.Height), Element = axisY });

			// Category labels.
			int points = data.Points;
			// Each point gets an equal share of the category length.
			float slot = (horizontal ? p.Height : p.Width) / (float)Math.Max(1, points);
			using (Brush text = new SolidBrush(axisX.TextColor.IsEmpty ? chart.ForeColor : axisX.TextColor))
			using (StringFormat sf = new StringFormat { Alignment = horizontal ? StringAlignment.Far : StringAlignment.Center, LineAlignment = horizontal ? StringAlignment.Center : StringAlignment.Near }) {
				Font xFont = axisX.Font ?? chart.Font;
				// Upright charts draw only every n-th category label so each has about four digits
				// of room; e.g. 10-pixel slots with a 28-pixel "0000" give every third label.
				// Horizontal charts draw all of them.
				int every = Math.Max(1, (int)Math.Ceiling(g.MeasureString("0000", xFont).Width / Math.Max(1f, slot)));
				// Scatter and bubble charts placed by X values draw no category labels.
				if (!xy)
					for (int i = 0; i < points; i += horizontal ? 1 : every) {
						float c = (horizontal ? p.Top : p.Left) + slot * (i + 0.5f);
						string label = chart.OnGetAxisLabel(axisX, PointLabel(i), i);
						if (horizontal)
							g.DrawString(label, xFont, text, p.Left - TickLength, c, sf);
						else
							g.DrawString(label, xFont, text, c, p.Bottom + TickLength, sf);
					}
			}
			hits.Add(new HitArea { Rect = horizontal ? new Rectangle(area.Left, p.Top, p.Left - area.Left, p.Height) : new Rectangle(p.Left, p.Bottom, p.Width, area.Bottom - p.Bottom), Element = axisX });

			// The axis lines always run down the left edge and along the bottom, whatever the
			// orientation.
			using (Pen axisPen = new Pen(chart.ForeColor)) {
				g.DrawLine(axisPen, p.Left, p.Top, p.Left, p.Bottom);
				g.DrawLine(axisPen, p.Left, p.Bottom, p.Right, p.Bottom);
			}

			// Series.
			int seriesCount = data.Series;
			// Counts visible bar-type series so that unstacked bars can share each slot side by
			// side.
			int barSeries = 0;
			for (int s = 0; s < seriesCount; s++)
				if (SeriesVisible(s) && IsBar(SeriesGallery(s)))
					barSeries++;
			int barIndex = 0;
			// Running positive and negative sums per point, so positive values stack upward and
			// negative values downward, each from zero.
			double[] positive = new double[points], negative = new double[points];
			// Tops of the last drawn series; a stacked area fills down to these instead of its own
			// bases.
			PointF[] previousTop = null;
			double xMin = 0, xMax = 1;
			if (xy)
				XRange(out xMin, out xMax);

			for (int s = 0; s < seriesCount; s++) {
				if (!SeriesVisible(s))
					continue;
				Gallery gallery = SeriesGallery(s);
				Color color = SeriesColor(s);
				PointF[] tops = new PointF[points];
				PointF[] bases = new PointF[points];
				bool[] hidden = new bool[points];
				for (int i = 0; i < points; i++) {
					double v = data.Y[s, i];
					// Null values are hidden but count as 0, so stacking sums and positions still
					// compute.
					hidden[i] = DataValues.IsNull(v);
					if (hidden[i])
						v = 0;
					double start = 0;
					if (stacked != Stacked.No) {
						// Values become percentages of the point's total of absolute visible
						// values; e.g. 1 and 3 give 25 and 75.
						if (stacked == Stacked.Stacked100) {
							double total = PointTotal(i);
							v = total == 0 ? 0 : v / total * 100;
						}
						// The segment starts at the running sum of its sign; e.g. values 5 then 3
						// at a point span 0 to 5 and 5 to 8.
						start = v >= 0 ? positive[i] : negative[i];
						if (v >= 0) positive[i] += v; else negative[i] += v;
						v += start;
					}
					else if (data.YFrom.HasData)
						start = data.YFrom[s, i];
					float c = (horizontal ? p.Top : p.Left) + slot * (i + 0.5f);
					if (xy) {
						double xv = data.X[s, i];
						c = (float)(p.Left + (xv - xMin) / (xMax - xMin) * p.Width);
					}
					// Both ends are clamped to the axis range, so values beyond a fixed Min or Max
					// draw at the plot edge.
					float start0 = toPixel(Math.Max(min, Math.Min(max, start)));
					float top = toPixel(Math.Max(min, Math.Min(max, v)));
					tops[i] = horizontal ? new PointF(top, c) : new PointF(c, top);
					bases[i] = horizontal ? new PointF(start0, c) : new PointF(c, start0);
				}

				if (IsBar(gallery)) {
					// Stacked bars share one full-width group; otherwise each bar series takes the
					// next group. Bars fill 70% of the slot starting 15% in; e.g. a 60-pixel slot
					// and 2 series give 21-pixel bars at offsets 9 and 30.
					int groups = stacked != Stacked.No ? 1 : barSeries;
					int group = stacked != Stacked.No ? 0 : barIndex++;
					float width = slot * 0.7f / groups;
					for (int i = 0; i < points; i++) {
						if (hidden[i])
							continue;
						float c = (horizontal ? p.Top : p.Left) + slot * (i + 0.15f) + width * group;
						RectangleF r = horizontal
							? RectangleF.FromLTRB(Math.Min(bases[i].X, tops[i].X), c, Math.Max(bases[i].X, tops[i].X), c + width)
							: RectangleF.FromLTRB(c, Math.Min(bases[i].Y, tops[i].Y), c + width, Math.Max(bases[i].Y, tops[i].Y));
						// With MultipleColors the palette colour follows the point index;
						// otherwise the series colour, unless the point has its own colour.
						using (Brush b = new SolidBrush(chart.AllSeries.MultipleColors ? PointColor(s, i) : PointColor(s, i, color)))
							g.FillRectangle(b, r);
						AddPointHit(Rectangle.Round(r), s, i);
					}
				}
				else if (gallery == Gallery.Area || gallery == Gallery.CurveArea || gallery == Gallery.Surface || gallery == Gallery.Contour) {
					using (GraphicsPath path = new GraphicsPath()) {
						path.AddLines(tops);
						// Cloned because Array.Reverse works in place and would otherwise reverse
						// tops, which later becomes previousTop, or bases.
						PointF[] back = (PointF[])(stacked != Stacked.No && previousTop != null ? previousTop : bases).Clone();
						Array.Reverse(back);
						path.AddLines(back);
						path.CloseFigure();
						using (Brush b = new SolidBrush(Color.FromArgb(200, color)))
							g.FillPath(b, path);
					}
					AddMarkerHits(tops, hidden, s);
				}
				else if (gallery == Gallery.HighLowClose || gallery == Gallery.OpenHighLowClose || gallery == Gallery.Candlestick) {
					// High-low galleries draw each point as a stick from its start to its value.
					using (Pen pen = new Pen(color, 2))
						for (int i = 0; i < points; i++)
							if (!hidden[i]) {
								g.DrawLine(pen, bases[i], tops[i]);
								AddPointHit(Rectangle.Round(RectangleF.FromLTRB(Math.Min(bases[i].X, tops[i].X) - 3, Math.Min(bases[i].Y, tops[i].Y) - 3, Math.Max(bases[i].X, tops[i].X) + 3, Math.Max(bases[i].Y, tops[i].Y) + 3)), s, i);
							}
				}
				else if (gallery == Gallery.Scatter || gallery == Gallery.Bubble) {
					for (int i = 0; i < points; i++) {
						if (hidden[i])
							continue;
						// A bubble's size comes from the next series' value at the same point,
						// clamped between 4 and a quarter of the plot height; the s++ below then
						// skips that size series. A bubble series drawn last uses the marker size
						// instead.
						float size = gallery == Gallery.Bubble && s + 1 < seriesCount ? (float)Math.Max(4, Math.Min(p.Height / 4, Math.Abs(DataValues.ToValidValue(data.Y[s + 1, i])))) : MarkerSize(s);
						RectangleF r = new RectangleF(tops[i].X - size / 2, tops[i].Y - size / 2, size, size);
						using (Brush b = new SolidBrush(gallery == Gallery.Bubble ? Color.FromArgb(180, color) : color))
							g.FillEllipse(b, r);
						AddPointHit(Rectangle.Round(r), s, i);
					}
					if (gallery == Gallery.Bubble)
						s++;
				}
				else {
					// Lines, step, curve, pareto's line and the rest draw as connected lines.
					using (Pen pen = new Pen(color, Math.Max(1, chart.Series.Count > s ? chart.Series[s].Line.Width : 2))) {
						// Hidden points are dropped so the line joins their neighbours; a line
						// needs at least two points.
						PointF[] visible = Visible(tops, hidden);
						if (visible.Length > 1) {
							if (gallery == Gallery.Curve)
								g.DrawCurve(pen, visible);
							else if (gallery == Gallery.Step)
								g.DrawLines(pen, Steps(visible, horizontal));
							else
								g.DrawLines(pen, visible);
						}
					}
					float marker = MarkerSize(s);
					if (chart.AllSeries.MarkerShape != MarkerShape.None)
						using (Brush b = new SolidBrush(color))
							for (int i = 0; i < points; i++)
								if (!hidden[i])
									g.FillEllipse(b, tops[i].X - marker / 2, tops[i].Y - marker / 2, marker, marker);
					AddMarkerHits(tops, hidden, s);
				}
				// Labels are drawn after the shapes so they sit on top.
				DrawPointLabels(g, s, tops, hidden);
				previousTop = tops;
			}
			// Added last, so HitTest's reverse scan checks the plot before the axes, titles and
			// legend.
			hits.Add(new HitArea { Rect = p, Element = new PlotElement() });
		}

		/// <summary>
		/// Uses series 0 only, in a centred square, with each point sized by its absolute value;
		/// with a zero total nothing is drawn, though the square still becomes the plot.
		/// </summary>
		void DrawPie(Graphics g, Rectangle area, Gallery gallery)
		{
			DataValues data = chart.Data;
			int size = Math.Min(area.Width, area.Height);
			Rectangle r = new Rectangle(area.Left + (area.Width - size) / 2, area.Top + (area.Height - size) / 2, size, size);
			plot = r;
			double total = 0;
			for (int p = 0; p < data.Points; p++)
				total += Math.Abs(DataValues.ToValidValue(data.Y[0, p]));
			if (total == 0)
				return;
			// Bands run top to bottom with heights in proportion to the values, and widths grow
			// linearly from zero at the apex. E.g. values 1 and 3 in a 200-pixel square: bands of
			// 50 and 150 pixels, the first ending a quarter as wide as the base.
			if (gallery == Gallery.Pyramid) {
				float y = r.Top;
				for (int p = 0; p < data.Points; p++) {
					float h = (float)(Math.Abs(DataValues.ToValidValue(data.Y[0, p])) / total * r.Height);
					float w0 = (y - r.Top) / r.Height * r.Width, w1 = (y + h - r.Top) / r.Height * r.Width;
					float cx = r.Left + r.Width / 2f;
					PointF[] poly = { new PointF(cx - w0 / 2, y), new PointF(cx + w0 / 2, y), new PointF(cx + w1 / 2, y + h), new PointF(cx - w1 / 2, y + h) };
					using (Brush b = new SolidBrush(PointColor(0, p)))
						g.FillPolygon(b, poly);
					// The path stays referenced by the hit list so later hit tests can use it.
					GraphicsPath path = new GraphicsPath();
					path.AddPolygon(poly);
					hits.Add(new HitArea { Path = path, Element = new PointHitElement(chart, 0, p, true, false) });
					y += h;
				}
				return;
			}
			// Starts at twelve o'clock; GDI+ sweeps clockwise.
			float angle = -90;
			for (int p = 0; p < data.Points; p++) {
				float sweep = (float)(Math.Abs(DataValues.ToValidValue(data.Y[0, p])) / total * 360);
				using (Brush b = new SolidBrush(PointColor(0, p)))
					g.FillPie(b, r, angle, sweep);
				GraphicsPath path = new GraphicsPath();
				// A minimum sweep of 0.01 degrees keeps a valid pie figure for a zero-valued
				// slice.
				path.AddPie(r, angle, Math.Max(sweep, 0.01f));
				hits.Add(new HitArea { Path = path, Element = new PointHitElement(chart, 0, p, true, false) });
				angle += sweep;
			}
			// The hole is painted over in the background colour with a quarter of the size inset
			// on each side, so its diameter is half; the hit paths stay full wedges, so the hole
			// still hits slices.
			if (gallery == Gallery.Doughnut)
				using (Brush b = new SolidBrush(chart.BackColor))
					g.FillEllipse(b, Rectangle.Inflate(r, -size / 4, -size / 4));
		}

		void DrawRadar(Graphics g, Rectangle area)
		{
			DataValues data = chart.Data;
			// Keeps 20 pixels of margin and needs at least three spokes; otherwise nothing is
			// drawn and the plot keeps the area.
			int size = Math.Min(area.Width, area.Height) - 20;
			if (size <= 0 || data.Points < 3)
				return;
			PointF center = new PointF(area.Left + area.Width / 2f, area.Top + area.Height / 2f);
			double min, max;
			ValueRange(Stacked.No, out min, out max);
			min = Math.Min(0, min);
			if (max <= min)
				max = min + 1;
			// Spokes are spread evenly clockwise from the top, and the radius runs linearly from
			// min at the centre to max at half the size; e.g. with 4 points, point 1 lies straight
			// right of the centre.
			Func<int, double, PointF> at = (i, v) => {
				double a = -Math.PI / 2 + 2 * Math.PI * i / data.Points;
				float rr = (float)((v - min) / (max - min) * size / 2);
				return new PointF(center.X + rr * (float)Math.Cos(a), center.Y + rr * (float)Math.Sin(a));
			};
			using (Pen spoke = new Pen(Color.FromArgb(64, chart.ForeColor)))
				for (int i = 0; i < data.Points; i++)
					g.DrawLine(spoke, center, at(i, max));
			for (int s = 0; s < data.Series; s++) {
				if (!SeriesVisible(s))
					continue;
				PointF[] pts = new PointF[data.Points];
				for (int i = 0; i < data.Points; i++)
					pts[i] = at(i, DataValues.ToValidValue(data.Y[s, i]));
				using (Pen pen = new Pen(SeriesColor(s), 2))
					g.DrawPolygon(pen, pts);
				// Radar has no hidden points; null values pass through ToValidValue.
				AddMarkerHits(pts, new bool[pts.Length], s);
			}
			plot = new Rectangle((int)(center.X - size / 2), (int)(center.Y - size / 2), size, size);
		}

		void DrawPointLabels(Graphics g, int s, PointF[] tops, bool[] hidden)
		{
			// Series past chart.Series use the chart-wide settings; labels show if either the
			// series or the chart turns them on.
			SeriesAttributes sa = s < chart.Series.Count ? chart.Series[s] : chart.AllSeries;
			if (!sa.PointLabels.Visible && !chart.AllSeries.PointLabels.Visible)
				return;
			Font font = sa.PointLabels.Font ?? chart.Font;
			ValueFormat format = chart.AxisY.LabelsFormat;
			using (Brush b = new SolidBrush(chart.ForeColor))
			using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Far })
				for (int i = 0; i < tops.Length; i++)
					if (!hidden[i])
						g.DrawString(format.FormatNumber(chart.Data.Y[s, i]), font, b, tops[i].X, tops[i].Y - 2, sf);
		}

		static PointF[] Visible(PointF[] points, bool[] hidden)
		{
			ArrayList list = new ArrayList();
			for (int i = 0; i < points.Length; i++)
				if (!hidden[i])
					list.Add(points[i]);
			return (PointF[])list.ToArray(typeof(PointF));
		}

		/// <summary>
		/// Puts a corner between neighbours; upright, the line runs level at the old value and then
		/// jumps. E.g. (0,10),(5,20) becomes (0,10),(5,10),(5,20).
		/// </summary>
		static PointF[] Steps(PointF[] points, bool horizontal)
		{
			ArrayList list = new ArrayList();
			for (int i = 0; i < points.Length; i++) {
				if (i > 0)
					list.Add(horizontal ? new PointF(points[i - 1].X, points[i].Y) : new PointF(points[i].X, points[i - 1].Y));
				list.Add(points[i]);
			}
			return (PointF[])list.ToArray(typeof(PointF));
		}

		#endregion

		#region Values and attributes

		/// <summary>
		/// Gantt and Pareto are drawn through the bar path too.
		/// </summary>
		static bool IsBar(Gallery g) { return g == Gallery.Bar || g == Gallery.Cube || g == Gallery.Gantt || g == Gallery.Pareto; }

		Gallery SeriesGallery(int s)
		{
			if (s < chart.Series.Count && chart.Series[s].HasAttribute(AttributeCode.Gallery))
				return chart.Series[s].Gallery;
			return chart.AllSeries.Gallery;
		}

		/// <summary>
		/// Series without an entry in chart.Series always count as visible.
		/// </summary>
		bool SeriesVisible(int s) { return s >= chart.Series.Count || chart.Series[s].Visible; }

		string SeriesText(int s)
		{
			string text = s < chart.Series.Count ? chart.Series[s].Text : null;
			// Unnamed series are numbered from 1.
			return string.IsNullOrEmpty(text) ? string.Format(CultureInfo.CurrentCulture, "{0}", s + 1) : text;
		}

		string PointLabel(int p)
		{
			string label = chart.AxisX.Labels[p];
			return string.IsNullOrEmpty(label) ? (p + 1).ToString(CultureInfo.CurrentCulture) : label;
		}

		float MarkerSize(int s)
		{
			// The drawn diameter is twice the MarkerSize setting, at least 2 pixels.
			return Math.Max(2, (s < chart.Series.Count ? chart.Series[s].MarkerSize : chart.AllSeries.MarkerSize) * 2);
		}

		Color PaletteColor(int index)
		{
			Color c = ((IAmbient)chart).GetPaletteColor(index);
			return c.IsEmpty ? DefaultColors[index % DefaultColors.Length] : c;
		}

		internal Color SeriesColor(int s)
		{
			if (s < chart.Series.Count && chart.Series[s].HasAttribute(AttributeCode.Color))
				return chart.Series[s].Color;
			return PaletteColor(s);
		}

		Color PointColor(int s, int p) { return PointColor(s, p, PaletteColor(p)); }

		Color PointColor(int s, int p, Color color)
		{
			// Without point attributes, or without a colour among them, the given colour is kept.
			PointAttributes pa = chart.pointAttributes == null ? null : chart.pointAttributes.GetAttributes(s, p);
			return pa != null && pa.HasAttribute(AttributeCode.Color) ? pa.Color : color;
		}

		double PointTotal(int p)
		{
			// Sums absolute values, so a Stacked100 total ignores sign.
			double total = 0;
			for (int s = 0; s < chart.Data.Series; s++)
				if (SeriesVisible(s))
					total += Math.Abs(DataValues.ToValidValue(chart.Data.Y[s, p]));
			return total;
		}

		/// <summary>The range the values take (stacked sums when stacked); zero is always in it for bars.</summary>
		void ValueRange(Stacked stacked, out double min, out double max)
		{
			DataValues data = chart.Data;
			min = double.MaxValue;
			max = double.MinValue;
			// Percent stacking always spans 0 to 100; Normal stacking takes each point's positive
			// and negative sums, and any other mode takes single values and their YFrom values.
			if (stacked == Stacked.Stacked100) {
				min = 0;
				max = 100;
				return;
			}
			for (int p = 0; p < data.Points; p++) {
				double pos = 0, neg = 0;
				for (int s = 0; s < data.Series; s++) {
					if (!SeriesVisible(s))
						continue;
					double v = data.Y[s, p];
					if (DataValues.IsNull(v))
						continue;
					if (stacked == Stacked.Normal) {
						if (v >= 0) pos += v; else neg += v;
					}
					else {
						min = Math.Min(min, v);
						max = Math.Max(max, v);
						if (data.YFrom.HasData) {
							min = Math.Min(min, data.YFrom[s, p]);
							max = Math.Max(max, data.YFrom[s, p]);
						}
					}
				}
				if (stacked == Stacked.Normal) {
					min = Math.Min(min, neg);
					max = Math.Max(max, pos);
				}
			}
			// With no usable value at all, the range falls back to 0 to 1.
			if (min == double.MaxValue) {
				min = 0;
				max = 1;
			}
			// An all-positive range starts at zero for bars, areas or a forced zero; an
			// all-negative range always ends at zero.
			if (min > 0 && (IsBar(chart.AllSeries.Gallery) || chart.AllSeries.Gallery == Gallery.Area || chart.AxisY.ForceZero))
				min = 0;
			if (max < 0)
				max = 0;
		}

		/// <summary>
		/// Covers hidden series too; with fewer than two distinct X values it falls back to 0 up to
		/// the point count (at least 1), which keeps X positions from dividing by zero.
		/// </summary>
		void XRange(out double min, out double max)
		{
			DataValues data = chart.Data;
			min = double.MaxValue;
			max = double.MinValue;
			for (int s = 0; s < data.Series; s++)
				for (int p = 0; p < data.Points; p++) {
					double v = data.X[s, p];
					if (DataValues.IsNull(v))
						continue;
					min = Math.Min(min, v);
					max = Math.Max(max, v);
				}
			if (max <= min) {
				min = 0;
				max = Math.Max(1, data.Points);
			}
		}

		/// <summary>A step of 1, 2 or 5 times a power of ten giving about five to ten grid lines.</summary>
		internal static double NiceStep(double range)
		{
			if (range <= 0)
				return 1;
			// Aims at about six steps, then rounds the raw step up to 1, 2, 5 or 10 times its
			// power of ten; e.g. a range of 120 gives a raw step of 20 and a step of 20.
			double raw = range / 6;
			double magnitude = Math.Pow(10, Math.Floor(Math.Log10(raw)));
			double n = raw / magnitude;
			return (n <= 1 ? 1 : n <= 2 ? 2 : n <= 5 ? 5 : 10) * magnitude;
		}

		#endregion

		#region Hit test

		void AddPointHit(Rectangle r, int s, int p)
		{
			// Thin shapes gain 2 pixels on each side so they stay clickable; a 1-pixel-wide bar
			// becomes 5 wide.
			if (r.Width < 3)
				r.Inflate(2, 0);
			if (r.Height < 3)
				r.Inflate(0, 2);
			hits.Add(new HitArea { Rect = r, Element = new PointHitElement(chart, s, p, true, false) });
		}

		void AddMarkerHits(PointF[] points, bool[] hidden, int s)
		{
			for (int i = 0; i < points.Length; i++)
				if (!hidden[i])
					AddPointHit(new Rectangle((int)points[i].X - 4, (int)points[i].Y - 4, 9, 9), s, i);
		}

		/// <summary>The object drawn last at a point of the last rendering, or null for the background.</summary>
		internal IHitTestElement HitTest(int x, int y, Size size)
		{
			// Hit tests answer from the last rendering of that size; one is made when there is none.
			if (lastSize != size && size.Width > 0 && size.Height > 0)
				using (Bitmap b = new Bitmap(size.Width, size.Height))
				using (Graphics g = Graphics.FromImage(b))
					Render(g, new Rectangle(Point.Empty, size));
			// Point areas come first in drawing order, so a marker or bar wins over the plot or an
			// axis area beneath it.
			for (int i = 0; i < hits.Count; i++) {
				HitArea h = (HitArea)hits[i];
				if (h.Element is PointHitElement && h.Contains(x, y))
					return h.Element;
			}
			// Otherwise the most recently drawn area that contains the point wins; null means the
			// background.
			for (int i = hits.Count - 1; i >= 0; i--) {
				HitArea h = (HitArea)hits[i];
				if (h.Contains(x, y))
					return h.Element;
			}
			return null;
		}

		#endregion
	}
}
