namespace DravoTec.WinForms {
    using System;
    using System.Collections;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using DravoTec.WinForms.Adornments;
    using DravoTec.WinForms.Internal;

    internal sealed partial class MarkHitDetector : PaintMarkBase {
        public bool DetectMarkBounds(Point point, bool locateMarker, out Rectangle bounds, bool useControlRect) {
            ScaleInfoBase base2 = this.m_scaleInfo;
            int num3 = base2.m_xyDist;
            // Unless m_uniformSpacing is set, the per-point distance from the X axis replaces the uniform
            // spacing.
            if (!this.m_uniformSpacing) {
                num3 = this.m_axisX.GetDistance(num3, this.m_currentPoint);
            }
            int cx;
            // The last visible point of a connected gallery gets width 1, as it has no next point
            // to reach.
            if ((this.m_currentPoint == base2.m_nScrollPos + base2.m_nNumMark - 1) && ((this.m_dwTypeProp & GalleryProp.Connected) != 0)) {
                cx = 1;
            }
            else {
                cx = num3 + 1;
            }
            if ((this.m_dwTypeProp & GalleryProp.Connected) != 0) {
                // In connected galleries the width is negated for a negative point while painting,
                // or for a positive point while detecting, so the box extends the other way.
                if (((this.m_pointSign < 0) && !this.m_bDetecting) || ((this.m_pointSign > 0) && this.m_bDetecting)) {
                    cx = -cx;
                }
            }
            RECT bd = useControlRect ? base2.m_rcControl : base2.m_rcChart;
            // Locating resets the depth to the full z range, so the box spans all series.
            if (locateMarker) {
                this.m_xyIndex = this.GetMarkerPos(this.m_currentSeries, this.m_currentPoint, out this.m_dXValue);
                this.m_p3DMarker.z = 0;
                this.m_zWidth = base2.m_zMax;
            }
            int pos = this.m_xyIndex;
            // Centered, non-connected marks straddle their position; e.g. distance 40 with xSign 1
            // moves pos back by 20.
            if (((this.m_dwTypeProp & GalleryProp.Centered) != 0) && ((this.m_dwTypeProp & GalleryProp.Connected) == 0)) {
                pos -= base2.m_xSign * num3 / 2;
            }
            RECT bc = new RECT();
            if (this.IsFlag(AttributesFlags.Show3D)) {
                // The eight corners of the marker's box, from the chart edges through the depth
                // m_zWidth. Their projected bounding rectangle is the hit area.
                Point3D[] pd1 = new Point3D[8];
                // Sentinels for the min/max loop. This assumes projected coordinates fall within
                // 0..20000.
                bc.left = 20000;
                bc.top = 20000;
                bc.right = 0;
                bc.bottom = 0;
                if (!base2.m_bHorizontal) {
                    pd1[0].x = pos;
                    pd1[0].y = bd.top;
                    pd1[0].z = this.m_p3DMarker.z;
                    pd1[1].x = pd1[0].x + cx;
                    pd1[1].y = pd1[0].y;
                    pd1[1].z = pd1[0].z;
                    pd1[2].x = pd1[0].x;
                    pd1[2].y = pd1[0].y;
                    pd1[2].z = pd1[0].z + this.m_zWidth;
                    pd1[3].x = pd1[1].x;
                    pd1[3].y = pd1[1].y;
                    pd1[3].z = pd1[2].z;
                    pd1[4].x = pd1[0].x;
                    pd1[4].y = bd.bottom;
                    pd1[4].z = pd1[0].z;
                    pd1[5].x = pd1[1].x;
                    pd1[5].y = pd1[4].y;
                    pd1[5].z = pd1[1].z;
                    pd1[6].x = pd1[2].x;
                    pd1[6].y = pd1[4].y;
                    pd1[6].z = pd1[2].z;
                    pd1[7].x = pd1[3].x;
                    pd1[7].y = pd1[4].y;
                    pd1[7].z = pd1[3].z;
                }
                else {
                    pd1[0].x = bd.left;
                    pd1[0].y = pos;
                    pd1[0].z = this.m_p3DMarker.z;
                    pd1[1].x = pd1[0].x;
                    // In horizontal charts the width runs up the y axis, hence the subtraction.
                    pd1[1].y = pd1[0].y - cx;
                    pd1[1].z = pd1[0].z;
                    pd1[2].x = pd1[0].x;
                    pd1[2].y = pd1[0].y;
                    pd1[2].z = pd1[0].z + this.m_zWidth;
                    pd1[3].x = pd1[1].x;
                    pd1[3].y = pd1[1].y;
                    pd1[3].z = pd1[2].z;
                    pd1[4].x = bd.right;
                    pd1[4].y = pd1[0].y;
                    pd1[4].z = pd1[0].z;
                    pd1[5].x = bd.right;
                    pd1[5].y = pd1[1].y;
                    pd1[5].z = pd1[1].z;
                    pd1[6].x = bd.right;
                    pd1[6].y = pd1[2].y;
                    pd1[6].z = pd1[2].z;
                    pd1[7].x = bd.right;
                    pd1[7].y = pd1[3].y;
                    pd1[7].z = pd1[3].z;
                }
                for (int index = 0; index < 8; index++) {
                    Point empty = this.m_engine3D.Project(ref pd1[index]);
                    if (empty.X > bc.right) {
                        bc.right = empty.X;
                    }
                    if (empty.X < bc.left) {
                        bc.left = empty.X;
                    }
                    if (empty.Y > bc.bottom) {
                        bc.bottom = empty.Y;
                    }
                    if (empty.Y < bc.top) {
                        bc.top = empty.Y;
                    }
                }
            }
            else if (!base2.m_bHorizontal) {
                bc.left = pos;
                bc.right = pos + cx;
                bc.top = bd.top;
                bc.bottom = bd.bottom;
            }
            else {
                bc.left = bd.left;
                bc.right = bd.right;
                bc.bottom = pos;
                bc.top = bc.bottom - cx;
            }
            // In locate mode the rectangle is returned and the hit result is always false;
            // otherwise bounds is empty and only the containment test counts.
            if (locateMarker) {
                bounds = (Rectangle) bc;
                return false;
            }
            bounds = Rectangle.Empty;
            return bc.Contains(point);
        }

        /// <summary>
        /// Makes a 1x1 bitmap whose single pixel shows what would be drawn at (x, y). The
        /// translation moves (x, y) onto pixel (0, 0), and the white fill gives a known starting
        /// colour for telling whether anything was painted there.
        /// </summary>
        private IGraphicsEx CreateDetectGraphics(int x, int y) {
            this.m_bitmapDetect = new Bitmap(1, 1);
            this.m_bitmapDetect.SetPixel(0, 0, Color.White);
            Graphics graphics = Graphics.FromImage(this.m_bitmapDetect);
            graphics.TranslateTransform((float) -x, (float) -y);
            this.m_gx = this.m_gxUtil = new GraphicsEx(graphics);
            // Smoothing is off so antialiased edges drawn near the point don't partly tint the one
            // pixel.
            this.m_gx.Smooth = SmoothFlags.None;
            this.m_xDetect = x;
            this.m_yDetect = y;
            return this.m_gx;
        }

        private class PaneEnumerator : IEnumerator, IEnumerable {
            private int m_index;
            private Rectangle m_rect;
            private Pane m_pane;
            private int m_count;
            private PaneCollection m_panes;
            private ScaleInfoBase m_scale;

            public PaneEnumerator(PaneCollection panes, ScaleInfoBase scaleInfo) {
                this.m_panes = panes;
                this.m_count = (panes != null) ? panes.Count : 0;
                this.m_rect = (Rectangle) scaleInfo.m_rcChart;
                this.m_scale = scaleInfo;
                this.Reset();
            }

            public IEnumerator GetEnumerator() {
                return this;
            }

            /// <summary>
            /// Current is the content rectangle of the current pane, or the chart rectangle when
            /// there are no panes; use CurrentPane for the pane itself.
            /// </summary>
            object IEnumerator.Current => this.m_rect;

            /// <summary>
            /// With no panes, Reset leaves the index at -2, so the first call steps to -1, passes
            /// the end check and yields the whole chart rectangle once; the next call reaches 0 and
            /// ends. With panes, any pane whose Proportion is 0 is skipped.
            /// </summary>
            public bool MoveNext() {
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
                // -2 rather than -1 when there are no panes, so MoveNext yields exactly one item,
                // the chart rectangle.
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
