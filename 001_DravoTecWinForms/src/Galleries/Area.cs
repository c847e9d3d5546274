/*
 * Paints an area chart one point per call: each call gets the current point's pixel position and
 * baseline through a PaintMarkBase and fills the region between the stored previous point and the
 * current one as a 3D trapezoid. A per-series state object carries the previous point, its
 * baseline and its hidden flags from call to call, and it is cleared whenever the first point
 * comes round. There is one state slot when not stacked, or one per series when stacked or
 * multi-stacked. DrawArea splits a segment at the zero line when the Y axis breaks at zero, fills
 * each part and then calls Line.PaintPoint. Paint's out values tell the caller whether to advance
 * by series or by point.
 */
using System.Drawing;

using DravoTec.WinForms;
using DravoTec.WinForms.Internal;

/// <summary> This is a Gallery Class for the Chart. </summary>
namespace DravoTec.WinForms.Galleries
{
	/// <summary> This is a Area Class for the Chart Gallery</summary>
	/// <!-- #BeginExportDocs -->
    // <synonyms>area,area chart</synonyms>
	// <remarks>
	// <para>
	// The Area chart is a series of Cartesian points which represent the terminal morphology of the data and is completed by a border and a fill. 
	// A very good example of the type of data which can be represented with this chart type is the Open - Close shape in a stock chart. 
    // Alternatively, area charts are widely used in oil & gas exploration to display upper and lower boundaries of oil layers and other earth layers.
    // This is an example of a reverse-YX chart, with the Y axis represented horizontally, increasing with depth going down.
	// </para>
    // <para>Draw example: <a href=DocExcerpts.Draw.Gallery.html>This chart drawn using the Draw method</a>.</para>
	// </remarks>
	// <book>User's Guide</book>
	/// <!-- #EndExportDocs -->
	public sealed class Area : IGalleryType
	{
		/// <summary>
		/// Holds the last accepted point of one series between successive Paint calls, so the next
		/// call knows where its segment starts.
		/// </summary>
		private class AreaSeriesState
		{
			public int PointX;

			public int PointY;

			public int BaseY;

			public bool WasHidden;

			/// <summary>
			/// Hidden state of the stored point before the latest one; a segment after a hidden gap
			/// gets its start face from this when hidden points are not interpolated.
			/// </summary>
			public bool PrevWasHidden;

			public double Value;

			public bool HasValue;

			/// <summary>
			/// Set when a hidden point with a real value arrives; the next call then closes the run
			/// with an end face at the stored point.
			/// </summary>
			public bool Flagged;
		}

		/// <summary>
		/// Reallocated whenever the required slot count changes, so switching between stacked and
		/// unstacked drops all previous per-series state.
		/// </summary>
		private AreaSeriesState[] states;

		void IGalleryType.Reset()
		{
		}

		int IGalleryType.GetNumSeries(int index)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int index)
		{
			return GalleryProp.Connected | GalleryProp.MustCluster | GalleryProp.Stacked | GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis | GalleryProp.UseIniValues;
		}

		object IGalleryType.GetAttr(int index, GalleryAttribute attribute, object value, PaintMarkBase markBase)
		{
			// Highlight attributes are borrowed from the Lines gallery; every other attribute
			// yields null.
			if (attribute == GalleryAttribute.Highlight)
			{
				return Chart.GetPointAttributes(Gallery.Lines, value);
			}
			return null;
		}

		private void AllocateStates(int count)
		{
			states = new AreaSeriesState[count];
			for (int i = 0; i < count; i++)
			{
				states[i] = new AreaSeriesState();
			}
		}

		void IGalleryType.Paint(int index, PaintMarkBase markBase, out int seriesStep, out int pointStep)
		{
			AreaSeriesState state;
			Stacked stacked = markBase.m_attributesThis.stacked;
			// When stacked, the caller walks all series for one point before the next point
			// (seriesStep 1), so each series needs its own slot, indexed by m_currentSeries.
			if (stacked != 0 || markBase.m_scaleInfo.m_multiStacked)
			{
				if (states == null || states.Length != markBase.m_scaleInfo.m_seriesCount)
				{
					AllocateStates(markBase.m_scaleInfo.m_seriesCount);
				}
				state = states[markBase.m_currentSeries];
			}
			else
			{
				if (states == null || states.Length != 1)
				{
					AllocateStates(1);
				}
				state = states[0];
			}
			int x = markBase.m_p3DMarker.x;
			int y = markBase.m_p3DMarker.y;
			int zero = markBase.m_xyZero;
			Face startFace;
			Face endFace;
			if (markBase.m_pointSign > 0)
			{
				startFace = Face.Left | Face.LeftBorder;
				endFace = Face.Right | Face.RightBorder;
			}
			else
			{
				startFace = Face.Right | Face.RightBorder;
				endFace = Face.Left | Face.LeftBorder;
			}
			// At the first point painting is switched off and the state is cleared, so no segment
			// is drawn from the previous pass's last point.
			if (markBase.m_currentPoint == markBase.m_firstPoint)
			{
				markBase.m_bPaint = false;
				state.HasValue = state.Flagged = false;
				state.WasHidden = state.PrevWasHidden = false;
			}
			bool interpolate = markBase.m_scaleInfo.m_data.InterpolateHidden;
			// Without interpolation, a segment that follows a hidden point is suppressed, which
			// leaves a visible gap.
			if (state.WasHidden && !interpolate)
			{
				markBase.m_bPaint = false;
			}
			// Closes a pending run with a zero-width area at the stored point carrying only the
			// end face: either a flagged hidden point came earlier, or the last point itself is
			// hidden.
			if (state.HasValue && (state.Flagged || (markBase.m_hidden && markBase.m_currentPoint == markBase.m_lastPoint)))
			{
				if ((!markBase.m_hidden && !interpolate) || markBase.m_currentPoint == markBase.m_lastPoint)
				{
					DrawArea(markBase, state.PointX, state.PointY, state.PointX, state.PointY, state.BaseY, state.BaseY, endFace | (Face)markBase.m_attributesThis.borderEffect);
				}
			}
			// A segment needs a stored previous point and painting enabled; in 2D a point at the
			// same pixel as the previous one adds nothing and is skipped.
			if (state.HasValue && markBase.m_bPaint && (x != state.PointX || y != state.PointY || markBase.IsFlag(AttributesFlags.Show3D)))
			{
				if (markBase.m_currentPoint == markBase.m_firstPoint)
				{
					if (markBase.m_firstPoint == markBase.m_lastPoint)
					{
						DrawArea(markBase, x, y, x + 1, y, zero, zero, Face.All);
					}
				}
				else
				{
					Face face = (Face)196608 | (Face)markBase.m_attributesThis.borderEffect;
					if (!markBase.IsFlag(AttributesFlags.InternalBorder))
					{
						face |= Face.NoSideBorders;
					}
					else if (markBase.m_dValue == double.MaxValue)
					{
						face |= Face.NoSideBorders | Face.LeftBorder;
					}
					else if (state.Value == double.MaxValue)
					{
						face |= Face.NoSideBorders;
						startFace &= (Face)(-100663297);
					}
					// The start face goes on the first real segment, the one ending at the point
					// after m_firstPoint in the m_pointSign direction, and on the first segment
					// after a non-interpolated hidden gap.
					if (markBase.m_currentPoint == markBase.m_firstPoint + markBase.m_pointSign || (state.PrevWasHidden && !interpolate))
					{
						face |= startFace;
					}
					if (markBase.m_currentPoint == markBase.m_lastPoint)
					{
						face |= endFace;
					}
					if (stacked == 0)
					{
						face |= Face.Top | Face.Bottom;
					}
					else if (!markBase.m_bDetecting || markBase.m_currentSeries == markBase.m_lastSeries)
					{
						if (markBase.m_currentSeries == markBase.m_firstSeries)
						{
							face |= Face.Top | Face.Bottom;
						}
						else if (markBase.m_dValue * markBase.m_axisY.PixelsPerUnit >= 0.0)
						{
							face |= (Face)1048576;
						}
						else
						{
							face |= (Face)2097152;
						}
					}
					// Fills from the stored point and its baseline to the current point and its
					// baseline.
					DrawArea(markBase, state.PointX, state.PointY, x, y, state.BaseY, zero, face);
				}
			}
			// Only real values move the anchor. A hidden point only sets Flagged and keeps the old
			// coordinates, so the next visible point still joins to the last visible one.
			if (markBase.m_dValue != double.MaxValue)
			{
				if (markBase.m_hidden)
				{
					state.Flagged = true;
				}
				else
				{
					state.PointX = x;
					state.PointY = y;
					state.BaseY = zero;
					state.Value = markBase.m_dValue;
					state.HasValue = true;
					state.Flagged = false;
				}
				state.PrevWasHidden = state.WasHidden;
				state.WasHidden = markBase.m_hidden;
			}
			// Stacked drawing clears the clip flags and steps to the next series; unstacked
			// drawing steps to the next point.
			if (stacked != 0 || markBase.m_scaleInfo.m_multiStacked)
			{
				markBase.m_clippedFlags = Outside.None;
				seriesStep = 1;
				pointStep = 0;
				return;
			}
			seriesStep = 0;
			pointStep = 1;
		}

		private static void DrawArea(PaintMarkBase markBase, int x1, int y1, int x2, int y2, int base1, int base2, Face face)
		{
			// Orders the ends left to right; for example x1=50, x2=10 swaps all three coordinate
			// pairs, so x1=10 afterwards.
			if (x1 > x2)
			{
				ChartUtil.Swap(ref x1, ref x2);
				ChartUtil.Swap(ref y1, ref y2);
				ChartUtil.Swap(ref base1, ref base2);
			}
			Point3D from = default(Point3D);
			Point3D to = default(Point3D);
			// The area spans depth from the marker's z to z plus m_zWidth.
			from.z = markBase.m_p3DMarker.z;
			to.z = markBase.m_p3DMarker.z + markBase.m_zWidth;
			Brush clipBrush = (markBase.m_clippedFlags != 0) ? markBase.m_brushClipped : null;
			int zeroY = markBase.m_axisY.ValueToPixel(markBase.m_scaleInfo, markBase.m_fZero);
			// A split is needed only when the axis breaks at zero, the data range contains zero,
			// the segment has width, there is no YFrom data, and the top edge strictly straddles
			// zeroY. Requiring a width also keeps the slope below from dividing by zero.
			bool crossesZero = (markBase.m_axisY.Style & AxisStyles.BreakZero) != 0
				&& markBase.m_minY <= 0.0
				&& markBase.m_maxY >= 0.0
				&& x2 != x1
				&& !markBase.m_scaleInfo.m_data.YFrom.HasData
				&& ((y1 > zeroY && y2 < zeroY) || (y1 < zeroY && y2 > zeroY));
			if (!crossesZero)
			{
				from.x = x1;
				from.y = y1;
				to.x = x2;
				to.y = base2;
				markBase.m_engine3D.Trapezoid(markBase.m_gx, from, to, markBase.m_brushFill, markBase.m_penBorder, clipBrush, face, Flag3D.CubeExactBorder, base1 - base2, y2 - y1);
			}
			else
			{
				double slope;
				double offset;
				// Finds the zero crossing on the baseline if the baseline also straddles zero,
				// otherwise on the top edge. Example: x1=0, y1=100, x2=100, y2=300, zeroY=200
				// gives slope 2, offset 100, crossX 50.
				if ((base1 > zeroY && base2 < zeroY) || (base1 < zeroY && base2 > zeroY))
				{
					slope = (double)(base2 - base1) / (double)(x2 - x1);
					offset = base1 - slope * x1;
				}
				else
				{
					slope = (double)(y2 - y1) / (double)(x2 - x1);
					offset = y1 - slope * x1;
				}
				// The cast truncates the crossing to whole pixels.
				int crossX = (int)((zeroY - offset) / slope);
				from.x = x1;
				from.y = y1;
				to.x = crossX;
				to.y = zeroY;
				// The left half runs from the first point to the crossing; its last two sizes are
				// clamped so the baseline part never goes past zero.
				if (y1 >= zeroY)
				{
					markBase.m_engine3D.Trapezoid(markBase.m_gx, from, to, markBase.m_brushFill, markBase.m_penBorder, clipBrush, face, Flag3D.None, base1 > zeroY ? base1 - zeroY : 0, zeroY - y1);
				}
				else
				{
					markBase.m_engine3D.Trapezoid(markBase.m_gx, from, to, markBase.m_brushFill, markBase.m_penBorder, clipBrush, face, Flag3D.None, base1 - zeroY, zeroY - y1);
				}
				// The right half runs from the crossing to the second point, with the same
				// clamping mirrored.
				from.x = crossX;
				from.y = zeroY;
				to.x = x2;
				to.y = y2;
				if (y2 <= zeroY)
				{
					markBase.m_engine3D.Trapezoid(markBase.m_gx, from, to, markBase.m_brushFill, markBase.m_penBorder, clipBrush, face, Flag3D.None, zeroY - y2, base2 - zeroY);
				}
				else
				{
					markBase.m_engine3D.Trapezoid(markBase.m_gx, from, to, markBase.m_brushFill, markBase.m_penBorder, clipBrush, face, Flag3D.None, zeroY - y2, base2 > zeroY ? base2 - zeroY : 0);
				}
			}
			// Line.PaintPoint is called with both segment ends after the fill, already in
			// left-to-right order.
			Line.PaintPoint(markBase, x1, y1, x2, y2, false);
		}

		/// <summary>Returns a string that represents the current object.</summary>
		/// <returns>A <see cref="T:System.String" /> that represents the current object.</returns>
		// <remarks>
		// For internal use only.
		// </remarks>
		/// <book>User's Guide</book>
		public override string ToString() => "Area";
	}
}
