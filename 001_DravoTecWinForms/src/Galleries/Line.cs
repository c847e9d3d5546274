/*
 * Draws a line or step series one point at a time, joining each point to the last visible one
 * before it. Paint stores the previous point's pixel position in fields, and those fields carry
 * state from one call to the next, so calls must come in point order with the first point first.
 * DrawClippedLine chooses the segments, and DrawSegment draws each one as a flat line in 2D or as
 * a filled ribbon in 3D. PaintPoint draws each marker and label one point late, so the segments
 * sit under them. Pareto reuses DrawSegment and PaintPoint.
 */
using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Galleries
{
    public sealed class Line : IGalleryType
	{
		void IGalleryType.Reset()
		{
		}

		int IGalleryType.GetNumSeries(int mListIndex)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int mListIndex)
		{
            // Index 8 has the same properties as every other index, plus ClipStraight.
            if (mListIndex == 8)
            {
                return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
                    GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis | GalleryProp.ClipStraight;
            }
			if (mListIndex == 1)
			{
				return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
					GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis;
			}
			return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
				GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis;
		}

		object IGalleryType.GetAttr(int mListIndex, GalleryAttribute attribute, object param, PaintMarkBase pm)
		{
			switch (attribute)
			{
				case GalleryAttribute.Highlight:
					return Chart.GetPointAttributes(Gallery.Lines, param);
				case GalleryAttribute.NumSeriesPaint:
					return null;
                case GalleryAttribute.DesignString:
                    // The stored string replaces the default name that ToString returns.
                    m_designGallery = param as string;
                    return null;
			}
			return null;
		}

		/// <summary>
		/// Pixel position of the last non-hidden point, which is where the next segment starts.
		/// </summary>
		private int m_detectMarkerX;
		private int m_detectMarkerY;
        private string m_designGallery;

        /// <summary>
        /// False until a visible point has been stored in this pass, so the first point draws no
        /// segment.
        /// </summary>
        private bool m_hasLastPoint;
		void IGalleryType.Paint(int mListIndex, PaintMarkBase pm, out int unitsPerSidePrev, out int unitsPerSideNext)
		{
			int x = pm.m_p3DMarker.x;
			int y = pm.m_p3DMarker.y;

            if (pm.m_currentPoint == pm.m_firstPoint)
			{
				m_hasLastPoint = false;
			}
			// A clipped point still gets its segment when the gallery is not Lines, such as Step,
			// because DrawClippedLine tests the clip flags for each step piece.
			if (pm.m_bPaint && !pm.m_hidden && (pm.m_clippedFlags == Outside.None || pm.m_attributesThis.gallery != Gallery.Lines))
			{
				DrawClippedLine(pm, x, y, m_detectMarkerX, m_detectMarkerY);
			}
			PaintPoint(pm, m_detectMarkerX, m_detectMarkerY, x, y, !pm.IsFlag(AttributesFlags.Show3D));
			// A hidden point leaves the stored position as it was, so the next visible point
			// connects across the gap.
			if (!pm.m_hidden)
			{
				m_detectMarkerX = x;
				m_detectMarkerY = y;
				m_hasLastPoint = true;
			}
            unitsPerSidePrev = 0;
			unitsPerSideNext = 1;
		}

		private void DrawClippedLine(PaintMarkBase pm, int x, int y, int lastX, int lastY)
		{
			if (!m_hasLastPoint)
			{
				return;
			}
			if (pm.m_attributesThis.gallery != Gallery.Step)
			{
				DrawSegment(pm, x, y, lastX, lastY);
				return;
			}
			// On a reversed x direction, the vertical piece is drawn at the old x and the
			// horizontal piece at the new y.
			if (x < lastX)
			{
				if (lastY != y && (pm.m_clippedFlagsLast & Outside.Right) == Outside.None)
				{
					DrawSegment(pm, lastX, y, lastX, lastY);
				}
				if ((pm.m_clippedFlags & Outside.Vertical) == Outside.None)
				{
					DrawSegment(pm, x, y, lastX, y);
				}
				return;
			}
			// Going forward from (10,50) to (30,20), the horizontal piece runs from (10,50) to
			// (30,50) and the vertical piece from (30,50) to (30,20).
			if (lastX != x && (pm.m_clippedFlagsLast & Outside.Vertical) == Outside.None)
			{
				DrawSegment(pm, x, lastY, lastX, lastY);
			}
			if (lastY != y && (pm.m_clippedFlags & Outside.Left) == Outside.None)
			{
				DrawSegment(pm, x, y, x, lastY);
			}
        }

		internal static void DrawSegment(PaintMarkBase pm, int x1, int y1, int x2, int y2)
		{
			if (!pm.IsFlag(AttributesFlags.Show3D))
			{
				// A zero-length 2D segment is skipped.
				if (x1 == x2 && y1 == y2)
				{
					return;
				}
				pm.m_gx.DrawLine(pm.m_penBorder, x2, y2, x1, y1);
				return;
			}
			// The points are ordered so that x1 >= x2. Corners 0 and 1 take (x2,y2) and corners 2
			// and 3 take (x1,y1), which spans the ribbon from depth z to z+zWidth.
			if (x2 > x1)
			{
				ChartUtil.Swap(ref x2, ref x1);
				ChartUtil.Swap(ref y2, ref y1);
			}
			Point3D[] corners = new Point3D[4];
			corners[0].z = (corners[3].z = pm.m_p3DMarker.z);
			corners[1].z = (corners[2].z = pm.m_p3DMarker.z + pm.m_zWidth);
			corners[2].x = (corners[3].x = x1);
			corners[2].y = (corners[3].y = y1);
			corners[0].x = (corners[1].x = x2);
			corners[0].y = (corners[1].y = y2);
			pm.m_engine3D.Plane(pm.m_gx, corners, 4, pm.m_brushFill, pm.m_bBorders ? pm.m_penMarker : null);
		}

		/// <summary>
		/// Draws the marker and label of the previous point rather than the current one, and draws
		/// the current point's own only when it is the last point.
		/// </summary>
		internal static void PaintPoint(PaintMarkBase pm, int lastX, int lastY, int x, int y, bool drawMarker)
		{
            if (pm.m_bDetecting)
            {
                return;
            }
            if (pm.m_currentPoint != pm.m_firstPoint)
            {
                // When highlighting is on, the previous point's attributes are selected again, and
                // the GDI objects are rebuilt only if that selection succeeds.
                if ((pm.m_flags & (PaintMarkFlags.HighlightPoint | PaintMarkFlags.HighlightMarker)) != PaintMarkFlags.None && 
                    pm.SelectPoint(pm.m_currentSeries, pm.m_previousPoint, false))
                {
                    pm.CreateGDIObjects(false);
                }
                if (!pm.m_hiddenLast && pm.m_clippedFlagsLast == Outside.None)
                {
                    if (drawMarker && pm.m_nOriginalMarkerShape != MarkerShape.None)
                    {
                        pm.DrawMarker(lastX, lastY, pm.m_p3DMarker.z);
                    }
                    Point3D lastPoint = default(Point3D);
                    lastPoint.x = lastX;
                    lastPoint.y = lastY;
                    lastPoint.z = pm.m_p3DMarker.z;
                    pm.PaintCurrentPointLabel(pm.m_engine3D.Project(ref lastPoint), true);
                }
            }
            if (pm.m_currentPoint == pm.m_lastPoint)
            {
                // Puts back the marker shape before the last point's attributes are selected and
                // drawn.
                pm.m_attributesThis.markerShape = pm.m_nOriginalMarkerShape;
                if (pm.SelectPoint(pm.m_currentSeries, pm.m_currentPoint, false))
                {
                    pm.CreateGDIObjects(true);
                }
                if (!pm.m_hidden && pm.m_clippedFlags == Outside.None)
                {
                    if (drawMarker && pm.m_attributesThis.markerShape != MarkerShape.None)
                    {
                        pm.DrawMarker(x, y, pm.m_p3DMarker.z);
                    }
                    pm.PaintCurrentPointLabel(pm.m_engine3D.Project(ref pm.m_p3DMarker), false);
                }
            }
        }

        public override string ToString()
        {
            if (m_designGallery != null)
                return m_designGallery;
            return "Line";
        }
    }
}
