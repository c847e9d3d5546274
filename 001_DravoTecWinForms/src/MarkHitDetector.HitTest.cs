/*
 * Finds which chart element lies under a given pixel: a data point, marker, axis, pane or title.
 * HitTestSeries and HitTestMarker each try a different way to find a point, and each falls back to
 * HitTestChartObjects. HitTestSeries works by locating the series, then asking the gallery to
 * hit-test itself or by painting it in detect mode. HitTestMarker runs the detect loop over
 * points, checking marker boxes and detection state. Both report results through fields the loop
 * sets, such as m_currentSeries and m_currentPoint, so those fields are read only after the loop
 * has run.
 */
namespace DravoTec.WinForms {

    /// <exclude/>
    internal sealed partial class MarkHitDetector : DravoTec.WinForms.Internal.PaintMarkBase {
		#region Methods

		/// <summary>
		/// Returns a chart object if one is hit, null when nothing is hit, or otherwise a
		/// PointHitElement built from the series and point that detection leaves current.
		/// </summary>
		private DravoTec.WinForms.Internal.IUIObject HitTestSeries( bool bIndirect, int x, int y) {
			DravoTec.WinForms.Internal.IUIObject iuiResult = HitTestChartObjects(bIndirect, x, y, false);
			if (iuiResult != null)
				return iuiResult;

			// Only indirect requests go on to series detection; direct ones stop after the
			// chart-object check.
			if (!bIndirect)
				return null;

			int seriesCount = m_scaleInfo.m_seriesCount;
			// With at most one visible series, or a gallery that neither draws one series per area
			// nor is mixed per series, all series share one plot, so detection covers the whole
			// range in a single cell.
			if (m_scaleInfo.m_visibleSeriesCount <= 1 ||
				((m_scaleInfo.m_dwTypeProp & DravoTec.WinForms.Internal.GalleryProp.OneSeries) == 0 && !IsMulti(DravoTec.WinForms.Internal.MultiFlag.Gallery))) {
				m_firstSeries = m_currentSeries = m_scaleInfo.m_firstSeries;
				m_lastSeries = m_scaleInfo.m_lastSeries;
				DetectLoop(1, -1, 100);
			} else {
				// Otherwise the chart rectangle is split into a grid of cells. Example: 5 visible
				// series, depth 1 and 2 columns gives 5 cells in (5+1)/2 = 3 rows; with a 400x300
				// rectangle, cells are 200x100, and a click 250,120 from the corner lands in
				// column 1, row 1, cell 3.
				int pointCountCat = (m_scaleInfo.m_visibleSeriesCount - m_scaleInfo.m_nDepth + 1);
				int pointCountCatHalf = GetNumberOfConsideredMultiGalleryGrids();
				int fullHeight = (pointCountCat + pointCountCatHalf - 1) / pointCountCatHalf;
				int pointSizeX = (m_scaleInfo.m_rcChart.right - m_scaleInfo.m_rcChart.left) / pointCountCatHalf;
				int pointSizeY = (m_scaleInfo.m_rcChart.bottom - m_scaleInfo.m_rcChart.top) / fullHeight;
				int pointIndexX = (x - m_scaleInfo.m_rcChart.left) / pointSizeX;
				int pointIndexY = (y - m_scaleInfo.m_rcChart.top) / pointSizeY;
				int cellIndex;
				cellIndex = pointIndexY * pointCountCatHalf + pointIndexX;

				if (!IsMulti(DravoTec.WinForms.Internal.MultiFlag.Gallery) && m_scaleInfo.m_visibleSeriesCount == seriesCount) {
					// When every series is visible and there is no per-series gallery, each cell
					// holds the same number of required series, so the cell index maps to a series
					// by multiplication.
					m_currentSeries = cellIndex * m_currentAttributes.GetReqSeries();
				} else {
					// Walks series in steps of their required-series count and counts only visible
					// groups, stopping at the group whose visible ordinal equals the cell index.
					int visibleIndex = 0;
					int start = 0;
					while (start < seriesCount) {
						SeriesAttributes sa = m_chart.GetSeriesAttributes(start);
						if (sa.Visible) {
							if (visibleIndex >= cellIndex)
								break;
							visibleIndex++;
						}
						start += sa.RequiredSeries;
					}
					m_currentSeries = start;
				}

				m_firstSeries = m_lastSeries = m_currentSeries;
				// A cell past the last visible group leaves the index at or beyond seriesCount, so
				// nothing is hit.
				if (m_currentSeries >= seriesCount)
					return null;

				DetectLoop(pointCountCatHalf, cellIndex, (int)m_currentAttributes.volume);
			}

			LoadSeriesAttributes(m_currentSeries);
			// The gallery must be loaded and prepared for the chosen series before it can be
			// hit-tested or painted.
			PrepareGallery(true);
			int gallerySeriesIndex = m_currentAttributes.galleryIndex;
			DravoTec.WinForms.Internal.IGalleryType gt = m_currentAttributes.galleryType;
			bool hitLG = false;
			DravoTec.WinForms.Internal.IGalleryTypeHitTest hitTester = gt as DravoTec.WinForms.Internal.IGalleryTypeHitTest;
			iuiResult = null;

			if (hitTester != null) {
				if (hitTester.HitTest(gallerySeriesIndex, this, x, y, out iuiResult))
					hitLG = true;
			} else {
				// Galleries without their own hit test are painted in detect mode between
				// SetupRectangles and RestoreRectangles; both outputs coming back zero is taken as
				// a hit.
				int newPoint;
				int newSeries;
				m_bAxis = false;
				SetupRectangles();
				gt.Paint(gallerySeriesIndex, this, out newPoint, out newSeries);
				RestoreRectangles();
				if (newPoint == 0 && newSeries == 0)
					hitLG = true;
			}

			// A gallery's own hit test may report a hit without giving an object, so a point
			// element is built from the current series and point.
			if (hitLG && iuiResult == null)
				iuiResult = new PointHitElement(m_chart, m_currentSeries, m_currentPoint, (m_flags & DravoTec.WinForms.Internal.PaintMarkFlags.InBetween) == 0, ShowMarkers);
			return iuiResult;
		}

		/// <summary>
		/// Axes and panes are checked only when bHitAxes is set and the style is not OnlyChart.
		/// Titles are reached only for direct requests on charts whose titles would be serialized.
		/// </summary>
		private DravoTec.WinForms.Internal.IUIObject HitTestChartObjects(bool bIndirect, int x, int y, bool bHitAxes)
		{
			DravoTec.WinForms.Internal.IUIObject iuiResult;
			System.Drawing.Rectangle [] margin = m_scaleInfo.GetMarginsArray();

			if (bHitAxes && !IsStyle(ChartStyles.OnlyChart)) {
				//Describtion AXES X
				iuiResult = m_chart.AxesX.HitAxes(this, margin, x, y, false);
				if (iuiResult != null)
					return iuiResult;

				// Panes are separate objects.
				iuiResult = m_chart.Panes.HitPanes(this, margin, x, y, false);
				if (iuiResult != null)
					return iuiResult;
			}

			if (bIndirect || !m_chart.ShouldSerializeTitles())
				return null;

			//Describtion Titles
			return m_chart.Titles.HitTitles(this, margin);
		}

		/// <summary>
		/// Same axes-then-panes order as HitTestChartObjects, but passes true to both calls and
		/// never checks titles.
		/// </summary>
		private DravoTec.WinForms.Internal.IUIObject HitTestAxesAndPanes(int x, int y, bool bHitAxes)
		{
			DravoTec.WinForms.Internal.IUIObject iuiResult;
			System.Drawing.Rectangle [] margin = m_scaleInfo.GetMarginsArray();

			if (!bHitAxes || IsStyle(ChartStyles.OnlyChart))
				return null;

			//Describtion AXES X
			iuiResult = m_chart.AxesX.HitAxes(this, margin, x, y, true);

			// Panes are separate objects.
			if (iuiResult == null)
				iuiResult = m_chart.Panes.HitPanes(this, margin, x, y, true);

			return iuiResult;
		}

		private DravoTec.WinForms.Internal.IUIObject HitTestMarker(bool bIndirect, int x, int y, ref System.Drawing.Point p3DMarker) {
			int nSeries, nIndex;
			GlobalAttributes allSeries;
			DravoTec.WinForms.Internal.IGalleryTypeHitTest cgt;

			bool bHit = false;
			bool bStackHit;
			bool bPrevHit = false;
			System.Drawing.Rectangle rcMarker;
			int nMarkerX, nMarkerY;
			DravoTec.WinForms.Internal.GalleryProp markerCentered = DravoTec.WinForms.Internal.GalleryProp.Marker | DravoTec.WinForms.Internal.GalleryProp.Centered;

			// Axes and panes take priority over any data point.
			DravoTec.WinForms.Internal.IUIObject iuiResult = HitTestAxesAndPanes(x, y, true);
			if (iuiResult != null)
				return iuiResult;

			allSeries = m_chart.AllSeries;
			cgt = allSeries.GalleryType as DravoTec.WinForms.Internal.IGalleryTypeHitTest;
			if (cgt != null)
			{
				// A gallery-level hit with no object falls through to marker detection. A miss
				// clears bIndirect, which skips the point loop and lets titles be tested in the
				// fallback.
				if (cgt.HitTest(allSeries.GalleryIndex, this, x, y, out iuiResult)) {
					if (iuiResult != null)
						return iuiResult;
				} else
					bIndirect = false;
			}

			m_detectStacked = m_globalAttributes.stacked != Stacked.No || m_scaleInfo.m_multiStacked;
			nSeries = nIndex = -1;
			bStackHit = false;

			if (bIndirect) {
				if ((m_dwTypeProp & DravoTec.WinForms.Internal.GalleryProp.NoDetect) != 0)
					m_nValues = 0;

				while (m_nValues != 0) {
					BeginLoop();

					int nMarkerRange;
					// Tolerance is the marker size for centered marker galleries with a visible
					// shape, 2 pixels for connected series, and 0 otherwise. At 0, and for hidden
					// points, only unconnected series count as a hit.
					if ((m_dwTypeProp & markerCentered) == markerCentered && m_attributesThis.markerShape != MarkerShape.None)
						nMarkerRange = m_attributesThis.markerSize;
					else
						nMarkerRange = m_bConnected ? 2 : 0;

					m_bHitMarker = bHit = false;
					if (nMarkerRange == 0 || m_scaleInfo.m_data.IsHidden(m_currentSeries, m_currentPoint)) {
						bHit = !m_bConnected;
					} else {
						GetPointPos();
						System.Drawing.Point p = m_engine3D.Project(ref m_p3DMarker);
						if (x > p.X + nMarkerRange || x < p.X - nMarkerRange || y > p.Y + nMarkerRange || y < p.Y - nMarkerRange) {
							if (!m_bConnected)
								m_bPaint = false;
						} else
							m_bHitMarker = bHit = true;
					}

					// When the series is not plotted against X data, the mark's bounds decide
					// whether the point still counts as painted.
					if (m_bPaint && !m_scaleInfo.m_bUseXData) {
						System.Drawing.Rectangle rcBounds;
						m_bPaint = DetectMarkBounds(p3DMarker, false, out rcBounds, false);
					}

					int loopStart, loopEnd;
					SaveLoopPosition(out loopStart, out loopEnd);
					// Non-stacked charts stop at the first hit. Stacked charts keep scanning so
					// that a later stacked segment can replace an earlier one. The index is
					// updated when the series changes, when a marker is hit, or while no marker
					// has been hit yet.
					if (m_bHitMarker || DetectCheck()) {
						if (!m_detectStacked) {
							nSeries = m_currentSeriesAttributes;
							nIndex = m_currentPoint;
							break;
						}

						if (nSeries != m_currentSeries || m_bHitMarker || !bPrevHit) {
							nIndex = m_currentPoint;
							bStackHit = bHit;
						}
						nSeries = m_currentSeriesAttributes;
						ResetDetect();
						if (m_bHitMarker)
							bPrevHit = true;
					}
					EndLoop(loopStart, loopEnd);
				}
			}

			// Without a detected point, the chart objects are tried with axis testing enabled.
			if (nSeries < 0 || nIndex < 0)
				return HitTestChartObjects(bIndirect, x, y, true);

			if (m_detectStacked)
				bHit = bStackHit;

			m_attributesThis.galleryType.Reset();
			// For connected series, a miss on the marker means the line segment was hit; when
			// points run forward, the segment is credited to the previous point.
			if (m_bConnected) {
				bHit = bHit || m_currentPoint == m_firstPoint;
				if (!bHit && m_pointSign > 0)
					nIndex = m_currentPoint - 1;
			}

			PointHitElement hitElement = new PointHitElement(m_chart, nSeries, nIndex, bHit, ShowMarkers);
			rcMarker = System.Drawing.Rectangle.Empty;
			if (bHit) {
				System.Drawing.Point p = m_engine3D.Project(ref m_p3DMarker);
				// Non-marker galleries get a box half as wide as a side-by-side slot and 6 pixels
				// tall. For example, m_xyWidth 40 with 2 side-by-side gives a 20x6 box, rotated
				// for horizontal charts.
				if ((m_dwTypeProp & markerCentered) != markerCentered) {
					nMarkerX = m_xyWidth / (m_scaleInfo.m_nSideBySide * 2);
					nMarkerY = 3;
					if (m_scaleInfo.m_bHorizontal)
						ChartUtil.Swap(ref nMarkerX, ref nMarkerY);
				} else {
					nMarkerX = nMarkerY = m_attributesThis.markerSize;
				}

				rcMarker = new System.Drawing.Rectangle(p.X - nMarkerX,
					p.Y - nMarkerY,
					nMarkerX * 2,
					nMarkerY * 2
					);
			}

			hitElement.SetTrackState(rcMarker, m_dwTypeProp, m_attributesThis.markerSize);
			return hitElement;
		}
		#endregion Methods
	}
}
