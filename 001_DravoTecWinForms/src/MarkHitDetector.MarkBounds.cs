/*
 * Measures and hit-tests the band that a data point occupies across the plot area. It also builds
 * a one-pixel drawing surface for detection and walks pane content rectangles. DetectMarkBounds
 * works in two modes. In locating mode it finds the current point's marker and returns its band
 * rectangle. Otherwise it reuses the stored marker position to test whether a point falls inside
 * the band. In 3D the band is a box projected through the 3D engine and reduced to its screen
 * bounding rectangle. PaneEnumerator yields the whole chart rectangle once when there are no
 * panes.
 */
namespace DravoTec.WinForms {
    using System;
    using System.Collections;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using DravoTec.WinForms.Adornments;
    using DravoTec.WinForms.Internal;

    internal sealed partial class MarkHitDetector : PaintMarkBase {
        /// <summary>
        /// With locateMarker true, this fills bounds and always returns false. Otherwise bounds is
        /// empty and the result says whether point lies in the band. That test uses m_xyIndex,
        /// m_p3DMarker.z and m_zWidth as left by an earlier locating call.
        /// </summary>
        public bool DetectMarkBounds(Point point, bool locateMarker, out Rectangle bounds, bool useControlRect) {
            ScaleInfoBase scaleInfo = this.m_scaleInfo;
            int distance = scaleInfo.m_xyDist;
            // Unless m_uniformSpacing is set, the per-point distance from the X axis replaces the uniform
            // spacing.
            if (!this.m_uniformSpacing) {
                distance = this.m_axisX.GetDistance(distance, this.m_currentPoint);
            }
            // cx is the band width in pixels, normally distance + 1, for example 21 for a spacing
            // of 20. For a connected gallery it is only 1 at the last visible point, m_nScrollPos
            // + m_nNumMark - 1, which is 14 for scroll position 5 and 10 marks.
            int cx;
            if ((this.m_currentPoint == scaleInfo.m_nScrollPos + scaleInfo.m_nNumMark - 1) && ((this.m_dwTypeProp & GalleryProp.Connected) != 0)) {
                cx = 1;
            }
            else {
                cx = distance + 1;
            }
            // For connected galleries a negative width moves the band to the other side of pos.
            // For example, 21 becomes -21 when m_pointSign is negative outside detection, or
            // positive during detection.
            if ((this.m_dwTypeProp & GalleryProp.Connected) != 0) {
                if (((this.m_pointSign < 0) && !this.m_bDetecting) || ((this.m_pointSign > 0) && this.m_bDetecting)) {
                    cx = -cx;
                }
            }
            // bd gives the band's extent across the axis, either the full control or only the
            // chart rectangle.
            RECT bd = useControlRect ? scaleInfo.m_rcControl : scaleInfo.m_rcChart;
            if (locateMarker) {
                // Locating recomputes the marker position, resets the depth origin to 0 and sets
                // the depth to the full z range.
                this.m_xyIndex = this.GetMarkerPos(this.m_currentSeries, this.m_currentPoint, out this.m_dXValue);
                this.m_p3DMarker.z = 0;
                this.m_zWidth = scaleInfo.m_zMax;
            }
            int pos = this.m_xyIndex;
            // Centered, non-connected marks straddle their position, so pos moves back half a
            // spacing in the axis direction: pos 100, distance 20 and m_xSign 1 give 90.
            if (((this.m_dwTypeProp & GalleryProp.Centered) != 0) && ((this.m_dwTypeProp & GalleryProp.Connected) == 0)) {
                pos -= scaleInfo.m_xSign * distance / 2;
            }
            RECT bc = new RECT();
            if (this.IsFlag(AttributesFlags.Show3D)) {
                Point3D[] corners = new Point3D[8];
                // Left and top start large while right and bottom start at 0, so the projected
                // corners shrink and grow them into their bounding rectangle.
                bc.left = 20000;
                bc.top = 20000;
                bc.right = 0;
                bc.bottom = 0;
                // The eight corners form the band's front and back faces: corners 2, 3, 6 and 7
                // sit m_zWidth deeper than corners 0, 1, 4 and 5.
                if (!scaleInfo.m_bHorizontal) {
                    corners[0].x = pos;
                    corners[0].y = bd.top;
                    corners[0].z = this.m_p3DMarker.z;
                    corners[1].x = corners[0].x + cx;
                    corners[1].y = corners[0].y;
                    corners[1].z = corners[0].z;
                    corners[2].x = corners[0].x;
                    corners[2].y = corners[0].y;
                    corners[2].z = corners[0].z + this.m_zWidth;
                    corners[3].x = corners[1].x;
                    corners[3].y = corners[1].y;
                    corners[3].z = corners[2].z;
                    corners[4].x = corners[0].x;
                    corners[4].y = bd.bottom;
                    corners[4].z = corners[0].z;
                    corners[5].x = corners[1].x;
                    corners[5].y = corners[4].y;
                    corners[5].z = corners[1].z;
                    corners[6].x = corners[2].x;
                    corners[6].y = corners[4].y;
                    corners[6].z = corners[2].z;
                    corners[7].x = corners[3].x;
                    corners[7].y = corners[4].y;
                    corners[7].z = corners[3].z;
                }
                else {
                    // In horizontal charts pos is a y value, and the band runs from bd.left to
                    // bd.right and extends cx upward, matching the 2D case below.
                    corners[0].x = bd.left;
                    corners[0].y = pos;
                    corners[0].z = this.m_p3DMarker.z;
                    corners[1].x = corners[0].x;
                    corners[1].y = corners[0].y - cx;
                    corners[1].z = corners[0].z;
                    corners[2].x = corners[0].x;
                    corners[2].y = corners[0].y;
                    corners[2].z = corners[0].z + this.m_zWidth;
                    corners[3].x = corners[1].x;
                    corners[3].y = corners[1].y;
                    corners[3].z = corners[2].z;
                    corners[4].x = bd.right;
                    corners[4].y = corners[0].y;
                    corners[4].z = corners[0].z;
                    corners[5].x = bd.right;
                    corners[5].y = corners[1].y;
                    corners[5].z = corners[1].z;
                    corners[6].x = bd.right;
                    corners[6].y = corners[2].y;
                    corners[6].z = corners[2].z;
                    corners[7].x = bd.right;
                    corners[7].y = corners[3].y;
                    corners[7].z = corners[3].z;
                }
                for (int index = 0; index < 8; index++) {
                    // Each corner is projected to screen space, and only the extremes are kept.
                    Point projected = this.m_engine3D.Project(ref corners[index]);
                    if (projected.X > bc.right) {
                        bc.right = projected.X;
                    }
                    if (projected.X < bc.left) {
                        bc.left = projected.X;
                    }
                    if (projected.Y > bc.bottom) {
                        bc.bottom = projected.Y;
                    }
                    if (projected.Y < bc.top) {
                        bc.top = projected.Y;
                    }
                }
            }
            else if (!scaleInfo.m_bHorizontal) {
                bc.left = pos;
                bc.right = pos + cx;
                bc.top = bd.top;
                bc.bottom = bd.bottom;
            }
            else {
                bc.left = bd.left;
                bc.right = bd.right;
                // Horizontal bands end at pos and rise by cx, so a negative cx puts top below
                // bottom.
                bc.bottom = pos;
                bc.top = bc.bottom - cx;
            }
            if (locateMarker) {
                bounds = (Rectangle) bc;
                return false;
            }
            bounds = Rectangle.Empty;
            return bc.Contains(point);
        }

        private IGraphicsEx CreateDetectGraphics(int x, int y) {
            // A white 1x1 bitmap is shifted by (-x, -y), so whatever is drawn at (x, y) lands on
            // its only pixel.
            this.m_bitmapDetect = new Bitmap(1, 1);
            this.m_bitmapDetect.SetPixel(0, 0, Color.White);
            Graphics graphics = Graphics.FromImage(this.m_bitmapDetect);
            graphics.TranslateTransform((float) -x, (float) -y);
            // The same wrapper becomes both m_gx and m_gxUtil, with smoothing off, and the offsets
            // are kept in m_xDetect and m_yDetect.
            this.m_gx = this.m_gxUtil = new GraphicsEx(graphics);
            this.m_gx.Smooth = SmoothFlags.None;
            this.m_xDetect = x;
            this.m_yDetect = y;
            return this.m_gx;
        }

        /// <summary>
        /// A single-pass enumerator that is its own enumerable. It yields pane content rectangles,
        /// skips panes whose Proportion is 0, and exposes the pane and position behind Current
        /// through CurrentPane and Index.
        /// </summary>
        private class PaneEnumerator : IEnumerator, IEnumerable {
            private int m_index;
            private Rectangle m_rect;
            private Pane m_pane;
            private int m_count;
            private PaneCollection m_panes;
            private ScaleInfoBase m_scale;

            public PaneEnumerator(PaneCollection panes, ScaleInfoBase scaleInfo) {
                this.m_panes = panes;
                // A null collection counts as empty.
                this.m_count = (panes != null) ? panes.Count : 0;
                this.m_rect = (Rectangle) scaleInfo.m_rcChart;
                this.m_scale = scaleInfo;
                this.Reset();
            }

            public IEnumerator GetEnumerator() {
                return this;
            }

            /// <summary>
            /// Before the first MoveNext, and in the empty case, Current is the chart rectangle.
            /// </summary>
            object IEnumerator.Current => this.m_rect;

            public bool MoveNext() {
                // Trace with no panes: Reset set the index to -2, and the first call moves it to
                // -1. That is below count 0, so the call returns true once, with the chart
                // rectangle and a null pane. The next call reaches 0 and ends. When panes exist,
                // the count check below never fires.
                while (true) {
                    this.m_index++;
                    if (this.m_index >= this.m_count) {
                        return false;
                    }
                    if (this.m_count <= 0) {
                        return true;
                    }
                    this.m_pane = this.m_panes[this.m_index];
                    this.m_rect = this.m_pane.GetContentRectangle(this.m_scale);
                    if (this.m_pane.Proportion != 0.0) {
                        return true;
                    }
                }
            }

            public void Reset() {
                // Starting at -2 lets the empty case pass one MoveNext before it ends.
                this.m_index = (this.m_count != 0) ? -1 : -2;
            }

            public Pane CurrentPane() {
                return this.m_pane;
            }

            public int Index() {
                return this.m_index;
            }
        }
    }
}
