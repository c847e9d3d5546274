/*
 * Draws a surface chart as coloured height bands. Each paint call receives one grid value, and
 * once that value has a neighbour at the previous point and one in the adjacent series, the four
 * values form a cell that is cut into horizontal bands one step tall and filled band by band.
 * Per-series positions in lastPoints and the carried previousY link consecutive calls, while the
 * colour source and the shared line pen are set up on the first call of a pass and released on the
 * last. The legend uses the same step and colours to list one row per band with its value range.
 * SurfaceDesign supplies smooth sample data within a minimum–maximum range.
 */
#pragma warning disable 1591
namespace DravoTec.WinForms.Galleries {
    using System;
    using System.ComponentModel;
    using System.ComponentModel.Design;
    using System.ComponentModel.Design.Serialization;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Drawing.Imaging;
    using System.Text;
    using DravoTec.WinForms;
    using DravoTec.WinForms.Internal;

    [DesignerSerializer(
        "DravoTec.Designer.GalleryObjSerializer,DravoTec.Designer, Version=7.0.2664.18405", typeof(CodeDomSerializer)
    )]
    public sealed class Surface : IGalleryType, IRequiresAmbient, IPersistable, ILegendItemCollection {

        private IAmbient ambient;
        /// <summary>
        /// Indexed by series: the pixel X and Y each series had at the point painted most recently,
        /// with Y set to -1 when that value was not painted.
        /// </summary>
        private Point[] lastPoints;
        /// <summary>
        /// Carries the Y that the previously visited series held at the previous point, saved just
        /// before it was overwritten, so the next call can use it as a cell corner.
        /// </summary>
        private int previousY;
        private ColorBlender colorBlender;
        /// <summary>
        /// Number of colour bands, computed once per pass in Paint and reused by every DrawCell
        /// loop.
        /// </summary>
        private int intervalCount;
        /// <summary>
        /// Clone of the border pen, used for grid or contour lines; owned here and disposed in
        /// Reset.
        /// </summary>
        private Pen linePen;
        private string designString;
        /// <summary>
        /// A positive value is a user-set step. A value of zero or below means automatic, and
        /// GetStep then stores the negated automatic step.
        /// </summary>
        private double stepValue;
        private Color[] colors;
        private bool showContourLines;
        private bool showGridLines;

        void IRequiresAmbient.SetAmbient(IAmbient ambient) {
            this.ambient = ambient;
        }

        /// <summary>
        /// The same call both loads and saves, depending on saving; the ref fields and the returned
        /// Colors value are written back either way. The step is not part of this persistence.
        /// </summary>
        void IPersistable.Serialize(bool saving, IPersistBase pb) {
            pb.Serialize("ShowContourLines", ref this.showContourLines, false);
            pb.Serialize("ShowGridLines", ref this.showGridLines, false);
            this.colors = (Color[])pb.Serialize("Colors", this.colors, null, ObjFlags.Array | ObjFlags.Color);
        }

        /// <summary>
        /// Runs at the end of each paint pass, so the pen cloned on the first call does not outlive
        /// the pass.
        /// </summary>
        void IGalleryType.Reset() {
            if (linePen != null) {
                linePen.Dispose();
                linePen = null;
            }
        }

        int IGalleryType.GetNumSeries(int gallery) {
            return 1;
        }

        /// <summary>
        /// The Surface gallery gets the same flags as any other id, except that the other ids also
        /// get No3D.
        /// </summary>
        GalleryProp IGalleryType.GetProperties(int gallery) {
            if (gallery == (int)Gallery.Surface) {
                return GalleryProp.MustCluster | GalleryProp.NoDetect | GalleryProp.XY | GalleryProp.Centered
                    | GalleryProp.Axis | GalleryProp.NoMulti | GalleryProp.NoClip
                    | GalleryProp.ConnectedZAxis | GalleryProp.CustomLegend;
            }
            else {
                return GalleryProp.MustCluster | GalleryProp.NoDetect | GalleryProp.XY | GalleryProp.Centered
                    | GalleryProp.Axis | GalleryProp.No3D | GalleryProp.NoMulti | GalleryProp.NoClip
                    | GalleryProp.ConnectedZAxis | GalleryProp.CustomLegend;
            }
        }

        /// <summary>
        /// A DesignString value is kept for ToString, and DesignObject yields a fresh sample-data
        /// provider. Every other id returns null.
        /// </summary>
        object IGalleryType.GetAttr(int gallery, GalleryAttribute id, object value, PaintMarkBase pmBase) {
            switch (id) {
                case GalleryAttribute.DesignString:
                    this.designString = value as string;
                    break;
                case GalleryAttribute.DesignObject:
                    return new SurfaceDesign();
            }
            return null;
        }

        void IGalleryType.Paint(int gallery, PaintMarkBase pmBase,
            out int numPointsDrawn, out int numEntriesDrawn) {
            // Sizing lastPoints to seriesCount + 1 lets it be indexed directly by the series
            // number. For example, with step 30 on a 0–100 range, the band count is ceil(3.33) =
            // 4, and the last band is clamped to the maximum.
            if (pmBase.m_bFirst) {
                if (this.lastPoints == null || this.lastPoints.Length != pmBase.m_scaleInfo.m_seriesCount + 1) {
                    this.lastPoints = new Point[pmBase.m_scaleInfo.m_seriesCount + 1];
                }
                double step = this.GetStep(pmBase.m_axisY, pmBase.m_minY, pmBase.m_maxY);
                this.intervalCount = (int)Math.Abs(Math.Ceiling((pmBase.m_maxY - pmBase.m_minY) / step));
            }

            // Sets up colours and the line pen once, at the first call of the pass, so that every
            // cell draws with the same band colours.
            if (pmBase.m_currentSeries == 0 && pmBase.m_currentPoint == pmBase.m_firstPoint) {
                this.InitColorBlender(pmBase.m_attributesThis.color, pmBase.m_attributesThis.alternateColor, this.intervalCount);
                if (this.showGridLines || this.showContourLines) {
                    this.linePen = (Pen)pmBase.m_penBorder.Clone();
                } else {
                    this.linePen = null;
                }
            }

            int x = pmBase.m_p3DMarker.x;
            // -1 marks an unpainted value; DrawCell skips any cell with such a corner.
            int y = pmBase.m_bPaint ? pmBase.m_xyValue : -1;

            // A cell needs both an earlier point and an adjacent series already painted, so the
            // first point and first series only record positions. The sign follows the direction
            // in which series are visited.
            if (pmBase.m_bPaint && pmBase.m_currentSeries != pmBase.m_firstSeries && pmBase.m_currentPoint != pmBase.m_firstPoint) {
                int sign = pmBase.m_lastSeries < pmBase.m_firstSeries ? -1 : 1;
                // The corners passed are: this series at this point, this series at the previous
                // point, the previously visited series at the previous point (previousY), and the
                // adjacent series at this point.
                this.DrawCell(
                    pmBase, x,
                    this.lastPoints[pmBase.m_currentSeries].X, y,
                    this.lastPoints[pmBase.m_currentSeries].Y, this.previousY,
                    this.lastPoints[pmBase.m_currentSeries - sign].Y);
            }

            // Must be read before the overwrite below; otherwise the next call would receive this
            // point's Y instead of the previous one.
            this.previousY = this.lastPoints[pmBase.m_currentSeries].Y;
            this.lastPoints[pmBase.m_currentSeries].X = x;
            this.lastPoints[pmBase.m_currentSeries].Y = y;
            numPointsDrawn = 1;
            numEntriesDrawn = 0;

            if (pmBase.m_currentSeries == pmBase.m_lastSeries) {
                if (pmBase.m_currentPoint == pmBase.m_lastPoint) {
                    ((IGalleryType)this).Reset();
                }
            }
        }

        /// <summary>
        /// Fills one quadrilateral cell band by band from the bottom value upward. Each band's
        /// polygon is clipped to that band's pixel rows and filled in the band's colour.
        /// </summary>
        private void DrawCell(
            PaintMarkBase pmBase, int x, int prevX, int y,
            int prevY, int adjacentPrevY, int adjacentY) {
            if (y == -1 || prevY == -1 || adjacentPrevY == -1 || adjacentY == -1) {
                return;
            }
            IEngine3D engine = pmBase.m_engine3D;
            Point3D[] pts3 = new Point3D[4];
            Point3D[] gPts3 = new Point3D[8];
            int sign = pmBase.m_lastSeries < pmBase.m_firstSeries ? -1 : 1;
            int z = pmBase.m_p3DMarker.z + ChartUtil.GetSeriesDepth(pmBase.m_zDist, pmBase.m_currentSeries, pmBase.m_scaleInfo.m_seriesCount);
            // The adjacent series lies one series depth away along z, on the side given by sign.
            int z2 = z - sign * (pmBase.m_zDist + pmBase.m_zDist / pmBase.m_scaleInfo.m_seriesCount + 1);

            pts3[0].x = prevX;
            pts3[0].y = prevY;
            pts3[0].z = z;
            pts3[1].x = prevX;
            pts3[1].y = adjacentPrevY;
            pts3[1].z = z2;
            pts3[2].x = x;
            pts3[2].y = adjacentY;
            pts3[2].z = z2;
            pts3[3].x = x;
            pts3[3].y = y;
            pts3[3].z = z;

            // This is a saddle case: opposite corners 0 and 2 are both above, or both below,
            // corners 1 and 3. A single flat quadrilateral would misrepresent such a cell, so it
            // is drawn as the triangles 0‑1‑2 and 0‑3‑2 instead.
            bool splitCell =
                (pts3[0].y > pts3[1].y && pts3[0].y > pts3[3].y && pts3[2].y > pts3[1].y && pts3[2].y > pts3[3].y)
                || (pts3[0].y < pts3[1].y && pts3[0].y < pts3[3].y && pts3[2].y < pts3[1].y && pts3[2].y < pts3[3].y);

            Axis axis = pmBase.m_axisY;
            double minPoint = pmBase.m_minY;
            double maxPoint = pmBase.m_maxY;
            double step = this.GetStep(axis, minPoint, maxPoint);
            int yPix = pmBase.m_minYPix;
            double yPoint = minPoint;
            // Restarting the blender for every cell means band i gets the same colour in every
            // cell.
            this.StartBlending();
            for (int rgbIndex = 0; rgbIndex < this.intervalCount; rgbIndex++) {
                Color border = this.GetColor(rgbIndex);
                Brush polyBrush = new SolidBrush(border);
                // With grid lines on, band outlines use the shared linePen. Otherwise the outline
                // is a pen in the band colour, created for this band and disposed at the end of
                // the iteration.
                Pen polyPen = this.showGridLines ? this.linePen : new Pen(polyBrush);
                Pen contourPen = (this.showContourLines && !this.showGridLines) ? this.linePen : null;
                yPoint += step;
                // Clamps the last band, which may be partial, to the maximum value so it stops at
                // the top of the data range.
                if (yPoint > maxPoint) {
                    yPoint = maxPoint;
                }
                // The band spans from one pixel past the previous band's top edge to the new top
                // edge. The first band starts from m_minYPix.
                int oldYPix = yPix + 1;
                yPix = axis.ValueToPixel(pmBase.m_scaleInfo, yPoint);

                if (!splitCell) {
                    // A zero count means no part of the cell falls in this band, so nothing is
                    // drawn.
                    int count = PolygonBuilder.ClipToBand(pts3, gPts3, yPix, oldYPix, 4);
                    if (count != 0) {
                        engine.Polygon3D(pmBase.m_gx, gPts3, count, polyBrush, polyPen);
                        this.DrawContourLines(pmBase.m_gx, engine, gPts3, count, oldYPix, contourPen);
                    }
                } else {
                    // Restores corner 1, because the second triangle of the previous band
                    // iteration replaced it with corner 3.
                    pts3[1].x = prevX;
                    pts3[1].y = adjacentPrevY;
                    pts3[1].z = z2;
                    int count = PolygonBuilder.ClipToBand(pts3, gPts3, yPix, oldYPix, 3);
                    if (count != 0) {
                        engine.Polygon3D(pmBase.m_gx, gPts3, count, polyBrush, polyPen);
                        this.DrawContourLines(pmBase.m_gx, engine, gPts3, count, oldYPix, contourPen);
                    }
                    // Replacing corner 1 with corner 3 turns points 0, 1, 2 into the second
                    // triangle 0‑3‑2.
                    pts3[1].x = x;
                    pts3[1].y = y;
                    pts3[1].z = z;
                    count = PolygonBuilder.ClipToBand(pts3, gPts3, yPix, oldYPix, 3);
                    if (count != 0) {
                        engine.Polygon3D(pmBase.m_gx, gPts3, count, polyBrush, polyPen);
                        this.DrawContourLines(pmBase.m_gx, engine, gPts3, count, oldYPix, contourPen);
                    }
                }

                polyBrush.Dispose();
                // The shared linePen is only disposed in Reset, never per band.
                if (!this.showGridLines) {
                    polyPen.Dispose();
                }
            }
        }

        /// <summary>
        /// Draws only those edges of the clipped polygon that lie along the given pixel row.
        /// Callers pass the band's lower edge, so these are the lines where the band meets the band
        /// below. The modulo closes the polygon by pairing the last vertex with the first.
        /// </summary>
        private void DrawContourLines(IGraphicsEx gx, IEngine3D engine, Point3D[] gPts3, int clst, int yPix, Pen pen) {
            if (!this.showContourLines || this.showGridLines) {
                return;
            }
            for (int k = 0; k < clst; k++) {
                int l = (k + 1) % clst;
                if (gPts3[l].y == gPts3[k].y && gPts3[k].y == yPix) {
                    engine.DrawLine(gx, pen, gPts3[l].x, gPts3[l].y, gPts3[l].z, gPts3[k].x, gPts3[k].y, gPts3[k].z);
                }
            }
        }

        /// <summary>
        /// When no custom colours are set, band colours are blended between the series colour and
        /// its alternate colour.
        /// </summary>
        private bool UseColorBlender {
            get { return this.colors == null || this.colors.Length == 0; }
        }

        private void InitColorBlender(Color current, Color alt, int intervals) {
            if (this.UseColorBlender) {
                if (alt.IsEmpty) {
                    // Without an alternate colour, the second blend colour is derived from the
                    // series colour.
                    alt = ChartUtil.ChangeBrightness(current, 0f);
                }

                this.colorBlender = new ColorBlender(current, alt, intervals);
            }
        }

        private void StartBlending() {
            if (this.UseColorBlender) {
                this.colorBlender.StartBlending();
            }
        }

        /// <summary>
        /// With the blender, the index is ignored and colours come out in call order. With custom
        /// colours, the index wraps around the array, and empty entries fall back to the ambient
        /// default colour for that slot.
        /// </summary>
        private Color GetColor(int index) {
            if (this.UseColorBlender) {
                return this.colorBlender.NextColor();
            }

            Color orig = this.colors[index % this.colors.Length];
            if (orig.IsEmpty) {
                return this.ambient.GetDefaultSeriesColor(index % this.colors.Length);
            }
            return orig;
        }

        /// <summary>
        /// Uses the user step if it is positive. Otherwise it uses the axis step, or a tenth of the
        /// range when the axis step is not positive, and stores that value negated so the automatic
        /// state is kept. For example, an axis step of 20 stores -20 and returns 20.
        /// </summary>
        private double GetStep(Axis axis, double minPoint, double maxPoint) {
            if (this.stepValue <= 0) {
                this.stepValue = -axis.CurrentStep;
                if (this.stepValue >= 0) {
                    this.stepValue = -Math.Abs((maxPoint - minPoint) / 10);
                }
            }
            return Math.Abs(this.stepValue);
        }

        bool ILegendItemCollection.ShowInLegend {
            // Only the gallery currently set globally on the ambient shows its bands in the
            // legend.
            get { return this.ambient != null && this.ambient.GlobalAttributes.galleryType == this; }
        }

        int ILegendItemCollection.CountVisible() {
            Axis axis = this.ambient.GlobalAttributes.axisY;
            double minValue, maxValue;
            axis.GetLimits(out minValue, out maxValue, true);
            double step = this.GetStep(axis, minValue, maxValue);
            // The number of rows is the number of step-sized bands across the axis range. For
            // example, Min 0, Max 100 and step 25 give 4 rows.
            return (int)Math.Ceiling((axis.Max - axis.Min) / step);
        }

        bool ILegendItemCollection.HasKeyLegends {
            get { return false; }
        }

        bool ILegendItemCollection.DrawLine(PaintMarkBase pm) {
            return false;
        }

        /// <summary>
        /// Legend rows reuse the series fields as band indices. By default they run from the top
        /// band down to 0, and ascending swaps this order. The current index starts one step before
        /// the first, so the first NextItem lands on it.
        /// </summary>
        void ILegendItemCollection.BeforeLoop(PaintMarkBase pm, bool ascending, bool selected, ref bool outRequestPost) {
            int count = ((ILegendItemCollection)this).CountVisible();
            outRequestPost = true;
            pm.m_firstSeries = count - 1;
            pm.m_lastSeries = 0;
            if (ascending) {
                ChartUtil.Swap(ref pm.m_firstSeries, ref pm.m_lastSeries);
            }
            if (ascending) {
                pm.m_seriesSign = 1;
            } else {
                pm.m_seriesSign = -1;
            }
            pm.m_currentSeries = pm.m_firstSeries - pm.m_seriesSign;
            pm.SelectSeries(0);
            if (ascending) {
                this.InitColorBlender(pm.m_attributesThis.color, pm.m_attributesThis.alternateColor, count);
            } else {
                // The descending legend starts at the top band, so the blend runs from the
                // alternate colour to the series colour. This way each row's colour matches the
                // band it labels.
                this.InitColorBlender(pm.m_attributesThis.alternateColor.IsEmpty ? ChartUtil.ChangeBrightness(pm.m_attributesThis.color, 0f) : pm.m_attributesThis.alternateColor, pm.m_attributesThis.color, count);
            }
        }

        void ILegendItemCollection.AfterLoop(PaintMarkBase pm) {
        }

        /// <summary>
        /// Advances to the next band and labels it "low - high", with both ends padded to the width
        /// of the wider formatted axis limit. For example, with Min 0, Max 100 and step 25, band 1
        /// becomes " 25 -  50".
        /// </summary>
        bool ILegendItemCollection.NextItem(PaintMarkBase pm, bool selected, out string name, out string legendvalue,
            out ILegendBoxItem lbi, out int index) {

            name = legendvalue = null;
            lbi = null;
            index = -1;
            if (pm.m_currentSeries == pm.m_lastSeries) {
                return false;
            }

            pm.m_currentSeries += pm.m_seriesSign;
            index = pm.m_currentSeries;

            Axis axis = pm.m_axisY;
            double step = this.GetStep(axis, pm.m_minY, pm.m_maxY);
            ValueFormat format = axis.GetDataFormat();
            StringBuilder range = new StringBuilder();
            int maxWidth = Math.Max(format.FormatNumber(axis.Max).Length, format.FormatNumber(axis.Min).Length);
            double current = axis.Min + step * pm.m_currentSeries;
            string str = format.FormatNumber(current);
            str = str.PadLeft(maxWidth, ' ');
            range.Append(str);
            range.Append(" - ");
            current = axis.Min + step * (pm.m_currentSeries + 1);
            str = format.FormatNumber(current);
            str = str.PadLeft(maxWidth, ' ');
            range.Append(str);
            legendvalue = range.ToString();
            pm.m_attributesThis.markerShape = MarkerShape.None;
            // Sets the colour for this band before the GDI objects are rebuilt, so the legend
            // swatch matches the chart.
            pm.m_attributesThis.color = this.GetColor(pm.m_currentSeries);
            pm.CreateGDIObjects(true);
            return true;
        }

        Size ILegendItemCollection.GetTextExtent(IGraphicsEx gs, Font font, out bool autoMultiLine, out Size offset) {
            offset = Size.Empty;
            Axis axis = this.ambient.GlobalAttributes.axisY;
            ValueFormat format = axis.GetDataFormat();
            int maxWidth = Math.Max(format.FormatNumber(axis.Max).Length, format.FormatNumber(axis.Min).Length);
            // The width is estimated from a string of nines twice the widest limit, plus the
            // separator. For a width of 3, this measures "999999 - ".
            string msg = string.Empty.PadLeft(maxWidth * 2, '9');
            msg += " - ";
            autoMultiLine = true;
            return gs.MeasureString(msg, font).ToSize();
        }

        bool ILegendItemCollection.GetHighlightArgs(Chart chart, int index, Internal.Highlight.HighlightEventArgs args) {
            return false;
        }

        ILabelCollection ILegendItemCollection.Labels {
            get { return null; }
        }

        private void RepaintGallery() {
            this.Repaint(RepaintFlags.HighQuality);
        }

        /// <summary>
        /// Does nothing until an ambient is attached; otherwise it always adds the gallery-update
        /// flag.
        /// </summary>
        private void Repaint(RepaintFlags flags) {
            if (this.ambient != null) {
                this.ambient.Repaint(flags | RepaintFlags.UpdateGallery);
            }
        }

        public override string ToString() {
            if (this.designString != null) {
                return this.designString;
            }
            return "Surface";
        }

        #region (ShowContourLines)

        [SfxDescription(
            "Surface.ShowContourLines"
        )]
        [DefaultValue(false)]
        [NotifyParentProperty(true)]
        public bool ShowContourLines {
            get { return this.showContourLines; }
            set {
                this.showContourLines = value;
                this.RepaintGallery();
            }
        }
        #endregion

        #region (ShowGridlines)

        [SfxDescription(
            "Surface.ShowGridLines"
        )]
        [DefaultValue(false)]
        [NotifyParentProperty(true)]
        public bool ShowGridLines {
            get { return this.showGridLines; }
            set {
                this.showGridLines = value;
                this.RepaintGallery();
            }
        }
        #endregion

        #region (Colors)

        [DefaultValue(null)]
        [Browsable(false)]
        public Color[] Colors {
            get { return this.colors; }
            // Stores a copy of the given array, so later changes to the caller's array do not
            // reach the chart. The legend and calculations are refreshed because both band colours
            // and the band count may change.
            set {
                if (value == null) {
                    this.colors = null;
                } else {
                    this.colors = new Color[value.Length];
                    value.CopyTo(this.colors, 0);
                }
                this.Repaint(RepaintFlags.HighQuality | RepaintFlags.Legend | RepaintFlags.Recalculate);
            }
        }
        #endregion

        #region (Step)

        [SfxDescription(
            "Surface.Step"
        )]
        [NotifyParentProperty(true)]
        public double Step {
            // A negative stored value is an automatic step, which is reported as 0.
            get { return (stepValue < 0) ? 0d : stepValue; }
            set {
                this.stepValue = value;
                this.Repaint(RepaintFlags.HighQuality | RepaintFlags.Legend | RepaintFlags.Recalculate);
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeStep() {
            // Only a step set by the user (a positive value) is written by the designer.
            return this.stepValue > 0d;
        }
        #endregion
    }

    /// <summary>
    /// Supplies design-time sample values for the surface within the range given by SetRange.
    /// </summary>
    internal sealed class SurfaceDesign : IGalleryDesign {
        private double minimum;
        private double maximum;

        void IGalleryDesign.GetRandomData(double[] data, Random rnd, int point, int maxPoint, int series, int maxSeries) {
            int mp = maxPoint;
            // The sine-cosine product lies between -1 and 1, so the value stays within [minimum,
            // maximum]. For example, point 0 gives sin 0 = 0, which is the midpoint.
            data[0] = this.minimum + (1 + Math.Sin(point * 2 * Math.PI / (double)(mp - 1)) * Math.Cos((series + 5) * 2 * Math.PI / (double)(mp - 1))) * (this.maximum - this.minimum) / 2;
        }

        /// <summary>
        /// Keeps the range that GetRandomData scales its samples into.
        /// </summary>
        void IGalleryDesign.SetRange(double oldMinimum, double oldMaximum) {
            this.minimum = oldMinimum;
            this.maximum = oldMaximum;
        }

        int IGalleryDesign.DesiredSeries {
            get {
                return -1;
            }
        }

        int IGalleryDesign.DesiredPoints {
            get {
                return -1;
            }
        }

        string IGalleryDesign.GetLabel(int point) {
            return null;
        }
    }
}
#pragma warning restore 1591
