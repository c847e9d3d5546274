using DravoTec.WinForms.Adornments;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms.Galleries
{
    /// <summary>
    /// Line gallery: joins each visible point to the previous visible one, either straight or
    /// stepped, and paints markers and labels one point behind the current point.
    /// </summary>
    public sealed class Line : IGalleryType
	{
		void IGalleryType.Reset()
		{
		}

		int IGalleryType.GetNumSeries(int A_0)
		{
			return 1;
		}

		GalleryProp IGalleryType.GetProperties(int A_0)
		{
            if (A_0 == 8)
            {
                return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
                    GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis | GalleryProp.ClipStraight;
            }
			if (A_0 == 1)
			{
				return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
					GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis;
			}
			return GalleryProp.NeedPen | GalleryProp.Connected | GalleryProp.Horz | GalleryProp.Marker |
				GalleryProp.XY | GalleryProp.Centered | GalleryProp.Axis;
		}

		object IGalleryType.GetAttr(int A_0, GalleryAttribute A_1, object A_2, PaintMarkBase A_3)
		{
			switch (A_1)
			{
				case GalleryAttribute.Highlight:
					return Chart.GetPointAttributes(Gallery.Lines, A_2);
				case GalleryAttribute.NumSeriesPaint:
					return null;
                case GalleryAttribute.DesignString:
                    m_designGallery = A_2 as string;
                    return null;
			}
			return null;
		}

		private int m_detectMarkerX;
		private int m_detectMarkerY;
        private string m_designGallery;

        private bool m_hasLastPoint;
		void IGalleryType.Paint(int A_0, PaintMarkBase A_1, out int A_2, out int A_3)
		{
			int x = A_1.m_p3DMarker.x;
			int y = A_1.m_p3DMarker.y;

            // The first point of a pass forgets the previous pass's point, so no segment is drawn
            // from the end of one series into the next.
            if (A_1.m_currentPoint == A_1.m_firstPoint)
			{
				m_hasLastPoint = false;
			}
			// Segments that are clipped are still drawn for any gallery other than Lines; for
			// Lines only unclipped points are joined.
			if (A_1.m_bPaint && !A_1.m_hidden && (A_1.m_clippedFlags == Outside.None || A_1.m_attributesThis.gallery != Gallery.Lines))
			{
				DrawClippedLine(A_1, x, y, m_detectMarkerX, m_detectMarkerY);
			}
			PaintPoint(A_1, m_detectMarkerX, m_detectMarkerY, x, y, !A_1.IsFlag(AttributesFlags.Show3D));
			// Hidden points keep the previous position, so the line bridges a hidden point and
			// links the nearest visible neighbours.
			if (!A_1.m_hidden)
			{
				m_detectMarkerX = x;
				m_detectMarkerY = y;
				m_hasLastPoint = true;
			}
            A_2 = 0;
			A_3 = 1;
		}

		private void DrawClippedLine(PaintMarkBase A_0, int A_1, int A_2, int A_3, int A_4)
		{
			if (!m_hasLastPoint)
			{
				return;
			}
			if (A_0.m_attributesThis.gallery != Gallery.Step)
			{
				DrawSegment(A_0, A_1, A_2, A_3, A_4);
				return;
			}
			// Step lines: one horizontal run at the new point's height and one vertical rise at
			// the previous point's x. Each is skipped when it is zero length or when the point it
			// hangs from is clipped on that side.
			if (A_1 < A_3)
			{
				if (A_4 != A_2 && (A_0.m_clippedFlagsLast & Outside.Right) == Outside.None)
				{
					DrawSegment(A_0, A_3, A_2, A_3, A_4);
				}
				if ((A_0.m_clippedFlags & Outside.Vertical) == Outside.None)
				{
					DrawSegment(A_0, A_1, A_2, A_3, A_2);
				}
				return;
			}
			if (A_3 != A_1 && (A_0.m_clippedFlagsLast & Outside.Vertical) == Outside.None)
			{
				DrawSegment(A_0, A_1, A_4, A_3, A_4);
			}
			if (A_4 != A_2 && (A_0.m_clippedFlags & Outside.Left) == Outside.None)
			{
				DrawSegment(A_0, A_1, A_2, A_1, A_4);
			}
        }

		internal static void DrawSegment(PaintMarkBase A_0, int A_1, int A_2, int A_3, int A_4)
		{
			// In 2D a zero-length segment is skipped, so no one-pixel dot appears where two points
			// coincide.
			if (!A_0.IsFlag(AttributesFlags.Show3D))
			{
				if (A_1 == A_3 && A_2 == A_4)
				{
					return;
				}
				A_0.m_gx.DrawLine(A_0.m_penBorder, A_3, A_4, A_1, A_2);
				return;
			}
			// In 3D the ends are ordered by x so the ribbon's corners always go in the same order
			// into Plane.
			if (A_3 > A_1)
			{
				ChartUtil.Swap(ref A_3, ref A_1);
				ChartUtil.Swap(ref A_4, ref A_2);
			}
			Point3D[] array = new Point3D[4];
			// The ribbon runs from the marker depth z to z plus m_zWidth. Corners 0 and 3 are at
			// the front and corners 1 and 2 at the back.
			array[0].z = (array[3].z = A_0.m_p3DMarker.z);
			array[1].z = (array[2].z = A_0.m_p3DMarker.z + A_0.m_zWidth);
			array[2].x = (array[3].x = A_1);
			array[2].y = (array[3].y = A_2);
			array[0].x = (array[1].x = A_3);
			array[0].y = (array[1].y = A_4);
			A_0.m_engine3D.Plane(A_0.m_gx, array, 4, A_0.m_brushFill, A_0.m_bBorders ? A_0.m_penMarker : null);
		}

		internal static void PaintPoint(PaintMarkBase A_0, int A_1, int A_2, int A_3, int A_4, bool A_5)
		{
            if (A_0.m_bDetecting)
            {
                return;
            }
            // Each call paints the previous point, so the marker drawn later by DrawMarker covers
            // the segment that just reached that point. The first point has no previous point yet.
            if (A_0.m_currentPoint != A_0.m_firstPoint)
            {
                if ((A_0.m_flags & (PaintMarkFlags.HighlightPoint | PaintMarkFlags.HighlightMarker)) != PaintMarkFlags.None && 
                    A_0.SelectPoint(A_0.m_currentSeries, A_0.m_previousPoint, false))
                {
                    A_0.CreateGDIObjects(false);
                }
                if (!A_0.m_hiddenLast && A_0.m_clippedFlagsLast == Outside.None)
                {
                    if (A_5 && A_0.m_nOriginalMarkerShape != MarkerShape.None)
                    {
                        A_0.DrawMarker(A_1, A_2, A_0.m_p3DMarker.z);
                    }
                    Point3D a_ = default(Point3D);
                    a_.x = A_1;
                    a_.y = A_2;
                    a_.z = A_0.m_p3DMarker.z;
                    A_0.PaintCurrentPointLabel(A_0.m_engine3D.Project(ref a_), true);
                }
            }
            // The last point has no later call, so it is painted here once its own attributes have
            // been selected again.
            if (A_0.m_currentPoint == A_0.m_lastPoint)
            {
                A_0.m_attributesThis.markerShape = A_0.m_nOriginalMarkerShape;
                if (A_0.SelectPoint(A_0.m_currentSeries, A_0.m_currentPoint, false))
                {
                    A_0.CreateGDIObjects(true);
                }
                if (!A_0.m_hidden && A_0.m_clippedFlags == Outside.None)
                {
                    if (A_5 && A_0.m_attributesThis.markerShape != MarkerShape.None)
                    {
                        A_0.DrawMarker(A_3, A_4, A_0.m_p3DMarker.z);
                    }
                    A_0.PaintCurrentPointLabel(A_0.m_engine3D.Project(ref A_0.m_p3DMarker), false);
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
