/*
 * Turns gallery type flags into connection, marker and accumulation settings, and draws axis zero
 * lines, wall and floor edges and filled axis ranges across the chart panes. It draws flat lines
 * through m_gx, or through m_engine3D when the Show3D flag is set. DrawGridFrontLines picks the
 * zero lines for the current back or front pass and hands them to DrawAxisLine. DrawAxisLine turns
 * a value into a pixel, drops pixels outside the chart rectangle, and calls DrawWallEdges or
 * DrawFloorEdges. FillAxisRange clamps a value range to the axis and fills it as floor planes for
 * a horizontal axis, otherwise as wall planes.
 */
using System.Drawing;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms {
	internal sealed partial class MarkHitDetector : PaintMarkBase {
		/// <summary>
		/// Markers show only when Connected is also set. For example, Stacked alone gives
		/// ACCUMFLAG.Stacked, and 100% stacking on either attribute set then adds PerValue and
		/// ReplacePercentage.
		/// </summary>
		private void ApplyGalleryProp(GalleryProp prop) {
			this.m_dwTypeProp = prop;
			this.m_bConnected = (this.m_dwTypeProp & GalleryProp.Connected) != GalleryProp.None;
			this.ShowMarkers = this.m_bConnected && (this.m_dwTypeProp & GalleryProp.Marker) != GalleryProp.None;
			m_nAccumulate = (this.m_dwTypeProp & (GalleryProp.Stacked | GalleryProp.Percentage)) != GalleryProp.None ? ACCUMFLAG.Stacked : ACCUMFLAG.None;
			// && binds tighter than ||, so the series attributes alone can also make this
			// condition true.
			if (this.m_attributesThis != null && this.m_attributesThis.stacked == Stacked.Stacked100 || this.m_attributesSeries.stacked == Stacked.Stacked100)
				m_nAccumulate |= ACCUMFLAG.PerValue | ACCUMFLAG.ReplacePercentage;
			if ((this.m_dwTypeProp & GalleryProp.AcumSeries) != GalleryProp.None)
				m_nAccumulate |= ACCUMFLAG.Accumulate | ACCUMFLAG.PerSeries;
			if (m_attributesThis != null && m_attributesThis.stacked == Stacked.Normal && (m_attributesThis.barShape == BarShape.Cone || m_attributesThis.barShape == BarShape.Pyramid))
				m_nAccumulate |= ACCUMFLAG.PerValue;
			// Marker attributes follow ShowMarkers only while a highlight mode is active.
			if (m_modeHighlight != 0)
				this.m_markerAttributes.ConnectedMarkers = this.ShowMarkers;
		}

		private void DrawGridFrontLines(bool drawAll, bool atBack) {
			bool gridFrontY = (this.m_axisY.Style & AxisStyles.GridFront) != AxisStyles.None;
			// Unless drawAll is set, a zero line goes in the back pass when its axis lacks
			// GridFront and in the front pass when it has it.
			if ((drawAll || atBack != gridFrontY) && this.m_axisY.IsZeroVisible())
				this.DrawAxisLine(atBack, 0, this.m_axisY, this.m_scaleInfo.m_bHorizontal, this.m_axisX.Line, true, HighlightState.Always);
			if (this.m_scaleInfo.m_bUseXData) {
				bool gridFrontX = (this.m_axisX.Style & AxisStyles.GridFront) != AxisStyles.None;
				if ((drawAll || atBack != gridFrontX) && this.m_axisX.IsZeroVisible())
					this.DrawAxisLine(atBack, 0, this.m_axisX, !this.m_scaleInfo.m_bHorizontal, this.m_axisY.Line, true, HighlightState.Always);
			}
		}

		/// <summary>
		/// Returns the value's pixel, or -1 when it lies outside the chart rectangle (bounds
		/// included). With draw false, callers can get the position without painting.
		/// </summary>
		public int DrawAxisLine(bool atBack, double value, Axis axis, bool vertical, Line line, bool draw, HighlightState state) {
			Pen pen = this.CreatePenWithDimming(line, state);
			int pixel = axis.ValueToPixel(value);
			// A non-vertical line is horizontal, so its pixel is a y checked against top and
			// bottom.
			if (!vertical) {
				if (pixel < this.m_scaleInfo.m_rcChart.top || pixel > this.m_scaleInfo.m_rcChart.bottom)
					pixel = -1;
				else if (draw)
					this.DrawWallEdges(pen, pixel, atBack);
			} else {
				if (pixel < this.m_scaleInfo.m_rcChart.left || pixel > this.m_scaleInfo.m_rcChart.right)
					pixel = -1;
				else if (draw)
					this.DrawFloorEdges(pen, pixel, atBack);
			}
			pen.Dispose();
			return pixel;
		}

		public void DrawWallEdges(Pen pen, int position, bool atBack) {
			// With m_x3DSig negative the side edge flips, so back lines run on the left.
			bool right = this.m_scaleInfo.m_x3DSig >= 0 ? atBack : !atBack;
			var paneRects = new PaneEnumerator(this.m_scaleInfo.m_bHorizontal ? this.m_panes : null, this.m_scaleInfo);
			foreach (Rectangle rect in paneRects) {
				if (IsFlag(AttributesFlags.Show3D)) {
					int depth;
					// Back lines sit at wall depth. Front lines sit at depth 0, or at m_zMax when
					// the wall itself is at 0, so they stay opposite the wall.
					if (atBack)
						depth = this.m_scaleInfo.m_zWall;
					else if (this.m_scaleInfo.m_zWall != 0)
						depth = 0;
					else
						depth = this.m_scaleInfo.m_zMax;
					this.m_engine3D.DrawLine(this.m_gx, pen, rect.Left, position, depth, rect.Right - 1, position, depth);
					int x = right ? rect.Right - 1 : rect.Left;
					// This second segment runs through the full depth, from 0 to m_zMax, at the
					// pane's side.
					this.m_engine3D.DrawLine(this.m_gx, pen, x, position, 0, x, position, this.m_scaleInfo.m_zMax);
				} else
					this.m_gx.DrawLine(pen, rect.Left, position, rect.Right, position);
			}
		}

		public void DrawFloorEdges(Pen pen, int position, bool atBack) {
			var paneRects = new PaneEnumerator(this.m_scaleInfo.m_bHorizontal ? null : this.m_panes, this.m_scaleInfo);
			foreach (Rectangle rect in paneRects) {
				if (IsFlag(AttributesFlags.Show3D)) {
					int depth;
					if (atBack)
						depth = this.m_scaleInfo.m_zWall;
					else if (this.m_scaleInfo.m_zWall != 0)
						depth = 0;
					else
						depth = this.m_scaleInfo.m_zMax;
					this.m_engine3D.DrawLine(this.m_gx, pen, position, rect.Bottom, depth, position, rect.Top, depth);
					// When there is no floor, the roles flip and back lines run along the top.
					bool bottom = this.m_scaleInfo.HasFloor ? atBack : !atBack;
					int y = bottom ? rect.Bottom : rect.Top;
					this.m_engine3D.DrawLine(this.m_gx, pen, position, y, 0, position, y, this.m_scaleInfo.m_zMax);
				} else {
					this.m_gx.DrawLine(pen, position, rect.Top, position, rect.Bottom);
				}
			}
		}

		public void FillAxisRange(Brush brush, Color color, double from, double to, Axis axis) {
			double min;
			double max;
			axis.GetValueRange(out min, out max, true);
			// For example, a range of 10 to 50 on a 0 to 30 axis becomes 10 to 30. A range wholly
			// outside collapses to one bound and returns without drawing.
			from = ChartUtil.Clamp(from, min, max);
			to = ChartUtil.Clamp(to, min, max);
			if (from == to)
				return;
			this.m_engine3D.SelectColor(this.m_gx, brush, color, BorderEffect.None);
			int toPixel = axis.ValueToPixel(to);
			int fromPixel = axis.ValueToPixel(from) - 1;
			if (axis.IsHorizontal(this.m_scaleInfo))
				this.DrawFloorPlanes(brush, toPixel, fromPixel);
			else
				this.DrawWallPlanes(brush, toPixel, fromPixel);
		}

		private void DrawWallPlanes(Brush brush, int top, int bottom) {
			int zWall = m_scaleInfo.m_zWall;
			int xWall = m_scaleInfo.m_xWall;
			// The back wall quad sits at z = zWall, and the side wall quad sits at x = xWall,
			// spanning depth 0 to m_zMax.
			Point3D[] wallPoints = new Point3D[4];
			wallPoints[0].z = wallPoints[1].z = wallPoints[2].z = wallPoints[3].z = zWall;
			wallPoints[0].y = wallPoints[1].y = top;
			wallPoints[2].y = wallPoints[3].y = bottom;
			Point3D[] sideWallPoints = new Point3D[4];
			sideWallPoints[0].x = sideWallPoints[1].x = sideWallPoints[2].x = sideWallPoints[3].x = xWall;
			sideWallPoints[1].z = sideWallPoints[2].z = 0;
			sideWallPoints[0].z = sideWallPoints[3].z = m_scaleInfo.m_zMax;
			sideWallPoints[0].y = sideWallPoints[1].y = top;
			sideWallPoints[2].y = sideWallPoints[3].y = bottom;
			Pen pen = new Pen(brush);
			try {
				PaneCollection panes;
				if (m_scaleInfo.m_bHorizontal)
					panes = this.m_panes;
				else
					panes = null;
				foreach (Rectangle rectangle in (new PaneEnumerator(panes, m_scaleInfo))) {
					// The quad is inset one pixel inside each pane on both sides.
					int left = rectangle.Left + 1;
					wallPoints[3].x = left;
					wallPoints[0].x = left;
					int right = rectangle.Right - 1;
					wallPoints[2].x = right;
					wallPoints[1].x = right;
					this.m_engine3D.Polygon3D(this.m_gx, wallPoints, 4, brush, pen);
				}
			} finally {
				pen.Dispose();
			}
			// The side wall is drawn once, after all panes, only in 3D and with no outline pen.
			if (IsFlag(AttributesFlags.Show3D))
				this.m_engine3D.Plane(this.m_gx, sideWallPoints, 4, brush, null);
		}
	}
}
