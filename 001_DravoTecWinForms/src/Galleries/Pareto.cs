namespace DravoTec.WinForms.Galleries
{
    /// <summary>
    /// Pareto gallery: draws a bar per value plus a line of the running total, scaled so that the
    /// series total reaches the top of the plot.
    /// </summary>
    public sealed class Pareto : Internal.IGalleryType
	{
		void Internal.IGalleryType.Reset()
		{
		}

		int Internal.IGalleryType.GetNumSeries(int A_0)
		{
			return 1;
		}

		Internal.GalleryProp Internal.IGalleryType.GetProperties(int A_0)
		{
			return Internal.GalleryProp.NeedPen | Internal.GalleryProp.MustCluster | Internal.GalleryProp.Marker | Internal.GalleryProp.Axis | Internal.GalleryProp.No3DView | Internal.GalleryProp.Percentage | Internal.GalleryProp.AcumScale | Internal.GalleryProp.AcumSeries | Internal.GalleryProp.NoCrossTab;
		}

		object Internal.IGalleryType.GetAttr(int A_0, Internal.GalleryAttribute A_1, object A_2, Internal.PaintMarkBase A_3)
		{
			return null;
		}

		private int m_detectMarkerX;
		private double m_nLastHeight;
		void Internal.IGalleryType.Paint(int A_0, Internal.PaintMarkBase A_1, out int A_2, out int A_3)
		{
			int num = A_1.m_xyValue;
			// Centres the bar within its slot, for example dist 20 and width 12 gives offset 4.
			int num2 = A_1.m_xyIndex + (A_1.m_xyDist - A_1.m_xyWidth) / 2;
			if (A_1.m_currentPoint == A_1.m_firstPoint)
			{
				m_nLastHeight = 0.0;
			}
			if (A_1.m_bPaint)
			{
				Bar.DrawBarShape(A_1, num2, num, A_1.m_xyWidth, A_1.m_minYPix, A_1.m_p3DMarker.z, A_1.m_zWidth, Internal.Face.All);
				if (!A_1.IsFlag(Internal.AttributesFlags.Show3D))
				{
					num2 += A_1.m_xyWidth;
				}
				// A running-total segment needs a previous point and a positive total; the check
				// on the total also prevents division by zero.
				if (!A_1.m_bDetecting && A_1.m_currentPoint != A_1.m_firstPoint && A_1.m_dTotalSeries > 0.0)
				{
					// Maps the running total into pixels from min to max. For example, with min
					// 300, max 100, total 50 and running total 25, the result is 300 - 25*200/50 =
					// 200.
					int nYPix = A_1.m_minYPix - (int)(m_nLastHeight * (double)(A_1.m_minYPix - A_1.m_maxYPix) / A_1.m_dTotalSeries);
					int num4 = A_1.m_minYPix - (int)((m_nLastHeight + A_1.m_dMarkerValue) * (double)(A_1.m_minYPix - A_1.m_maxYPix) / A_1.m_dTotalSeries);
					Line.DrawSegment(A_1, num2, num4, m_detectMarkerX, nYPix);
					Line.PaintPoint(A_1, m_detectMarkerX, nYPix, num2, num4, !A_1.IsFlag(Internal.AttributesFlags.Show3D));
				}
			}
			// The running total and the previous x are updated even when nothing is painted, so
			// the totals stay right for later points.
			m_nLastHeight += A_1.m_dMarkerValue;
			m_detectMarkerX = num2;
			A_1.m_xyIndex = A_1.m_xyIndex + A_1.m_scaleInfo.m_xSign * A_1.m_xyDist / 2;
			A_1.GetPointPos();
			A_2 = 0;
			A_3 = 1;
		}

        public override string ToString()
        {
            return "Pareto";
        }
    }
}
