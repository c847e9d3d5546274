/*
 * Draws a Pareto chart: one bar per point, plus a cumulative line scaled against the series total.
 * A running sum and the previous line x carry over from one Paint call to the next, so points must
 * come in order starting from the first point. The line pieces are drawn with Line's DrawSegment
 * and PaintPoint.
 */
namespace DravoTec.WinForms.Galleries
{
    public sealed class Pareto : Internal.IGalleryType
	{
		void Internal.IGalleryType.Reset()
		{
		}

		int Internal.IGalleryType.GetNumSeries(int mListIndex)
		{
			return 1;
		}

		Internal.GalleryProp Internal.IGalleryType.GetProperties(int mListIndex)
		{
			return Internal.GalleryProp.NeedPen | Internal.GalleryProp.MustCluster | Internal.GalleryProp.Marker | Internal.GalleryProp.Axis | Internal.GalleryProp.No3DView | Internal.GalleryProp.Percentage | Internal.GalleryProp.AcumScale | Internal.GalleryProp.AcumSeries | Internal.GalleryProp.NoCrossTab;
		}

		object Internal.IGalleryType.GetAttr(int mListIndex, Internal.GalleryAttribute attribute, object param, Internal.PaintMarkBase pm)
		{
			return null;
		}

		private int m_detectMarkerX;
		/// <summary>
		/// Running sum of the earlier point values, reset at the first point.
		/// </summary>
		private double m_nLastHeight;
		void Internal.IGalleryType.Paint(int mListIndex, Internal.PaintMarkBase pm, out int unitsPerSidePrev, out int unitsPerSideNext)
		{
			int yValue = pm.m_xyValue;
			// Centres the bar in its slot, offset by half the spare width.
			int x = pm.m_xyIndex + (pm.m_xyDist - pm.m_xyWidth) / 2;
			if (pm.m_currentPoint == pm.m_firstPoint)
			{
				m_nLastHeight = 0.0;
			}
			if (pm.m_bPaint)
			{
				Bar.DrawBarShape(pm, x, yValue, pm.m_xyWidth, pm.m_minYPix, pm.m_p3DMarker.z, pm.m_zWidth, Internal.Face.All);
				if (!pm.IsFlag(Internal.AttributesFlags.Show3D))
				{
					// In 2D, the line is anchored at the bar's right edge.
					x += pm.m_xyWidth;
				}
				// The first point has no earlier point to connect to, and a zero total would make
				// the scale divide by zero.
				if (!pm.m_bDetecting && pm.m_currentPoint != pm.m_firstPoint && pm.m_dTotalSeries > 0.0)
				{
					// With a total of 100, minYPix 400 and maxYPix 0, a sum of 60 maps to 160 and
					// a sum of 60+20 maps to 80.
					int nYPix = pm.m_minYPix - (int)(m_nLastHeight * (double)(pm.m_minYPix - pm.m_maxYPix) / pm.m_dTotalSeries);
					int nextYPix = pm.m_minYPix - (int)((m_nLastHeight + pm.m_dMarkerValue) * (double)(pm.m_minYPix - pm.m_maxYPix) / pm.m_dTotalSeries);
					Line.DrawSegment(pm, x, nextYPix, m_detectMarkerX, nYPix);
					Line.PaintPoint(pm, m_detectMarkerX, nYPix, x, nextYPix, !pm.IsFlag(Internal.AttributesFlags.Show3D));
				}
			}
			m_nLastHeight += pm.m_dMarkerValue;
			m_detectMarkerX = x;
			// Moves the index forward by half a slot in the axis direction, then recomputes the
			// point position from it.
			pm.m_xyIndex = pm.m_xyIndex + pm.m_scaleInfo.m_xSign * pm.m_xyDist / 2;
			pm.GetPointPos();
			unitsPerSidePrev = 0;
			unitsPerSideNext = 1;
		}

        public override string ToString()
        {
            return "Pareto";
        }
    }
}
