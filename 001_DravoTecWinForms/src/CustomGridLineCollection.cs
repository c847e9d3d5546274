/*
 * Maintains the custom grid lines attached to one axis and serves them to drawing, hit testing,
 * layout and the legend. Each item is given the collection's axis when added, and again whenever
 * the internal Axis setter runs. Painting and hit testing both push every line through PaintLine
 * on a MarkHitDetector. Legend output is a cursor walk: BeforeLoop stores first, last, step and
 * current indices on the PaintMarkBase, and each NextItem call advances that shared state, so
 * BeforeLoop must run before the first NextItem.
 */
using System;
using System.Drawing;
using System.Security.Permissions;
using System.ComponentModel;
using DravoTec.WinForms;
using DravoTec.WinForms.Collections;
using DravoTec.WinForms.Util;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Visitors;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms {
    /// <summary>
    /// A collection of <see cref="DravoTec.WinForms.CustomGridLine"/> objects associated with an axis.
    /// </summary>
    /// <seealso cref="DravoTec.WinForms.Axis.CustomGridLines"/>
    public sealed class CustomGridLineCollection : LabelAwareCollection, IRequiresAmbient, ILegendItemCollection {
        Axis axis;

        /// <summary>
        /// Initializes a new instance of the <see cref="DravoTec.WinForms.CustomGridLineCollection"/> class.
        /// </summary>
        public CustomGridLineCollection() : this(null, null) {
            }

        /// <summary>
        /// The public constructor passes null for both ambient and axis, so lines added before Axis
        /// is set get a null axis.
        /// </summary>
        internal CustomGridLineCollection(IAmbient ambient, Axis axis) : base(ambient, true, RepaintFlags.DrawArea | RepaintFlags.ReliefUpdated | RepaintFlags.Behind) {
            this.axis = axis;
            }

        protected override object NewItem() {
            return new CustomGridLine();
            }

        void IRequiresAmbient.SetAmbient(IAmbient ambient) {
            base.SetAmbient(ambient);
            }

        internal void UpdateItems(MarkHitDetector deleg, Axis axis, bool bind) {
            foreach (CustomGridLine customGridLine in this)
                customGridLine.PaintLine(deleg, axis, bind);
            }

        internal void ExpandBounds(ScaleInfoBase scaleInfo, Axis axis, RepaintFlags repaintFlags, ref Rectangle rc, IGraphicsEx gg) {
            foreach(CustomGridLine customGridLine in this) {
                if(customGridLine == null)
                    continue;

                RepaintFlags cgRepaintFlags = customGridLine.GetRepaintFlags(scaleInfo, axis);

                // Only lines whose own repaint flags share at least one bit with the requested
                // flags can widen the bounds.
                if((repaintFlags & cgRepaintFlags) != 0) {
                    Rectangle cgRect = new Rectangle(0, 0, 0, 0);
                    Size sz = gg.MeasureString(customGridLine.BuildText(axis), customGridLine.Font).ToSize();
                    // The row is sized from the measured label width plus 4 pixels of padding.
                    ChartUtil.GetRowRect(ref cgRect, cgRepaintFlags, sz.Width + 4);

                    // Each field is maxed on its own, so the result is not a rectangle union. For
                    // example, rc (10,0,50,20) and cgRect (0,5,80,10) give (10,5,80,20).
                    rc.X = Math.Max(rc.X, cgRect.X);
                    rc.Y = Math.Max(rc.Y, cgRect.Y);
                    rc.Width = Math.Max(rc.Width, cgRect.Width);
                    rc.Height = Math.Max(rc.Height, cgRect.Height);
                    }
                }
            }

        /// <summary>
        /// Lines are tested in collection order, and the first one the detector reports wins. Null
        /// is returned when none match.
        /// </summary>
        internal IUIObject FindHitItem(MarkHitDetector deleg, Axis axis, bool classify) {
            foreach(CustomGridLine cg in this) {
                cg.PaintLine(deleg, axis, classify);
                if(deleg.DetectCheck()) {
                    return cg;
                    }
                }
            return null;
            }

        protected override void PrepareItemBeforeAdding(object item, int index) {
            base.PrepareItemBeforeAdding(item, index);
            CustomGridLine markerRule = (CustomGridLine)item;
            // The collection's current axis is copied onto every line as it is added, after the
            // base preparation step.
            markerRule.Axis = this.axis;
            }

        /// <summary>
        /// Gets the <see cref="DravoTec.WinForms.CustomGridLine"/> item at the specified index.
        /// </summary>
        public new CustomGridLine this[int index] {
            get {
                return (CustomGridLine)base[index];
                }
            }

        /// <summary>
        /// Returns a reference to the <b>Axis</b> instance the constant lines are assigned to. For internal use only.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        public Axis Axis {
            get { return this.axis; }
            internal set {
                axis = value;
                // Existing lines are re-pointed to the new axis so they stay in step with the
                // collection.
                foreach(CustomGridLine cg in this) {
                    cg.Axis = value;
                    }
                }
            }

        /// <summary>Adds a range of <see cref="CustomGridLine"/> to the collection.</summary>
        public void AddRange(CustomGridLine[] items) {
            base.AddRange(items);
            }

        /// <summary>Adds an instance of <see cref="CustomGridLine"/> to the collection.</summary>
        public void Add(CustomGridLine constLine) {
            base.Add(constLine);
            }

        /// <summary>Inserts an instance of <see cref="CustomGridLine"/> to the collection at the specified position.</summary>
        public void Insert(int index, CustomGridLine item) {
            base.Insert(index, item);
            }

        /// <summary>Copies the contents of the collection into an array instance of <see cref="CustomGridLine"/> at the specified position.</summary>
        public void CopyTo(CustomGridLine[] items, int index) {
            base.CopyTo(items, index);
            }

        /// <summary>Removes the item instance of <see cref="CustomGridLine"/> from the collection.</summary>
        public void Remove(CustomGridLine item) {
            base.Remove(item);
            }

        #region ILegendItemCollection
        bool ILegendItemCollection.ShowInLegend {
            // This is true whenever any line exists, even if CountVisible would report fewer.
            get { return Count > 0; }
            }

        int ILegendItemCollection.CountVisible() {
            return ((ILabelCollection)this).CountNotEmpty;
            }

        bool ILegendItemCollection.HasKeyLegends { get { return false; } }

        bool ILegendItemCollection.DrawLine(PaintMarkBase iPaint) {
            return true;
            }

        void ILegendItemCollection.BeforeLoop(PaintMarkBase iPaint, bool countDown, bool indexed,
            ref bool pointByPoint) {
            // For Count 3 counting down, the values become first 2, last 0, sign -1 and current 3,
            // so NextItem yields 2, 1, 0. For an empty ascending collection, last is -1 and
            // current is -1, so the first NextItem returns false.
            iPaint.m_firstSeries = 0;
            iPaint.m_lastSeries = Count - 1;
            if(countDown)
                ChartUtil.Swap(ref iPaint.m_firstSeries, ref iPaint.m_lastSeries);

            iPaint.m_seriesSign = (countDown ? -1 : 1);
            iPaint.m_currentSeries = iPaint.m_firstSeries - iPaint.m_seriesSign;
            }

        void ILegendItemCollection.AfterLoop(PaintMarkBase iPaint) {
            }

        bool ILegendItemCollection.NextItem(PaintMarkBase iPaint, bool keyLegend,
            out string xValue, out string yValue, out ILegendBoxItem lbi, out int index) {
            CustomGridLine customGridLine;

            xValue = null;
            yValue = null;
            lbi = null;
            index = -1;

            #region Current
            // The end check runs before advancing, so the item at m_lastSeries is still returned
            // once.
            if(iPaint.m_currentSeries == iPaint.m_lastSeries)
                return false;

            iPaint.m_currentSeries += iPaint.m_seriesSign;
            index = iPaint.m_currentSeries;
            customGridLine = this[iPaint.m_currentSeries];

            // The legend symbol is a plain line with no marker, drawn with the line's color, width
            // (narrowed to short) and dash style.
            iPaint.m_attributesThis.markerShape = MarkerShape.None;
            iPaint.m_attributesThis.color = customGridLine.Color;
            iPaint.m_attributesThis.line.width = (short)customGridLine.Width;
            iPaint.m_attributesThis.line.dashStyle = customGridLine.Style;
            iPaint.m_dwTypeProp |= GalleryProp.NeedPen | GalleryProp.Marker;

            // In highlight mode, the line's Highlight series and point decide whether the entry is
            // dimmed or highlighted.
            if(iPaint.m_modeHighlight != 0) {
                ConditionalHighlightAttributes highlight = customGridLine.Highlight;
                iPaint.DimOrHighlight(highlight.Series, highlight.Point, false);
                }
            #endregion

            // Pens are built only after every attribute above is set, so they reflect the current
            // line.
            iPaint.CreateGDIObjects(false);

            // The line's text is reported as the y value, and xValue stays null.
            yValue = customGridLine.Text;
            lbi = customGridLine;

            return true;
            }

        System.Drawing.Size ILegendItemCollection.GetTextExtent(IGraphicsEx gg, System.Drawing.Font font,
            out bool hide, out Size ignored) {
            // No ignored size is ever reported.
            ignored = Size.Empty;
            return ((ILabelCollection)this).GetTextExtent(gg, font, false, out hide);
            }

        bool ILegendItemCollection.GetHighlightArgs(Chart chart, int index, 
            DravoTec.WinForms.Internal.Highlight.HighlightEventArgs args) {
            // The index is used without a range check, so it must already refer to an existing
            // line.
            CustomGridLine customGridLine = this[index];

            return ((DravoTec.WinForms.Internal.Highlight.IHighlightObject)customGridLine).IsHighlight(chart, null, args);
            }

        ILabelCollection ILegendItemCollection.Labels {
            get { return this; }
            }
        #endregion
        }
    }
