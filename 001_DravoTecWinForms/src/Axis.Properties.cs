/*
 * Supplies the axis's legend entries and its public, designer-visible settings. Legend drawing
 * calls BeforeLoop to set a first point, last point and step sign on a PaintMarkBase. It then
 * calls NextItem repeatedly, moving m_currentPoint one step per call until it reaches m_lastPoint.
 * Text is picked from custom labels, then shared X values, then key labels, then a numbered mask,
 * and GetTextExtent sizes entries by the same order. Most property setters store the value and
 * call Repaint with flags for what must be recomputed, and several getters create their objects on
 * first use.
 */
namespace DravoTec.WinForms
{
    using DravoTec.WinForms.Internal;
    using DravoTec.WinForms.Internal.Highlight;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Globalization;

    public abstract partial class Axis : AxisSectionBase, IPersistable, ILegendItemCollection, IScrollBarContainer, IUIObjPaint, IUIObjectTrack, IHighlightObject, IRequiresAmbient, IRequiresIndex, IDisposable
    {
        /// <summary>
        /// A custom-legend gallery never lists axis items. One-series galleries and EachBar always
        /// list them. Otherwise items are listed only when key labels exist and hold at least one
        /// entry.
        /// </summary>
        bool ILegendItemCollection.ShowInLegend
        {
            get
            {
                if ((Ambient.ScaleInfo.m_dwTypeProp & GalleryProp.CustomLegend) != 0)
                    return false;
                if ((Ambient.ScaleInfo.m_dwTypeProp & GalleryProp.OneSeries) != 0 || Ambient.ScaleInfo.IsFlag(AttributesFlags.EachBar))
                    return true;
                if (keyLabelCollection == null)
                    return false;
                return keyLabelCollection.Count > 0;
            }
        }

        int ILegendItemCollection.CountVisible()
        {
            // True only when custom labels exist and at least one of them is empty.
            bool hasEmptyLabels = customLabels != null && customLabels.CountNotEmpty != customLabels.Count;
            // When only some points are visible, empty labels are counted inside the visible
            // window alone. For example, with m_nNumMark 5, scrollOffset 10 and labels 10 to 14 of
            // which two are empty, the result is 3.
            if (hasEmptyLabels && Ambient.ScaleInfo.m_nNumMark != Ambient.ScaleInfo.m_pointCount)
            {
                int count = Ambient.ScaleInfo.m_nNumMark;
                // The loop runs from 0 up to m_nNumMark exclusive, so it reads m_nNumMark
                // labels starting at scrollOffset. The count it starts from is m_nNumMark as
                // well.
                for (int i = 0; i < Ambient.ScaleInfo.m_nNumMark; i++)
                {
                    if (customLabels[scrollOffset + i].Length == 0)
                        count--;
                }
                return count;
            }
            // Every point is visible here, so the whole collection's non-empty count applies.
            if (hasEmptyLabels)
                return customLabels.CountNotEmpty;
            // With no empty labels, or no custom labels at all, each visible mark counts as one
            // entry.
            return Ambient.ScaleInfo.m_nNumMark;
        }

        bool ILegendItemCollection.HasKeyLegends
        {
            get { return HasKeyLegends; }
        }

        /// <summary>
        /// Decides whether legend text comes from the custom labels; it is false for a null or
        /// empty collection.
        /// </summary>
        private bool HasLegends
        {
            get { return customLabels != null && customLabels.Count != 0; }
        }

        private bool HasKeyLegends
        {
            get
            {
                if (keyLabelCollection != null)
                    return keyLabelCollection.Count != 0;
                return false;
            }
        }

        /// <summary>
        /// X values serve as legend text only when X data is present and shared.
        /// </summary>
        private static bool HasSharedXData(ScaleInfoBase scaleInfo)
        {
            return scaleInfo.m_data.X.HasData && scaleInfo.m_data.X.Shared;
        }

        /// <summary>
        /// A line sample is drawn only for pen-based galleries, and never in 3D.
        /// </summary>
        bool ILegendItemCollection.DrawLine(PaintMarkBase paintMark)
        {
            return (paintMark.m_dwTypeProp & GalleryProp.NeedPen) != 0 && !paintMark.IsFlag(AttributesFlags.Show3D);
        }

        /// <summary>
        /// Sets the range that NextItem walks; NextItem reads m_currentPoint, m_lastPoint and
        /// m_pointSign as set here.
        /// </summary>
        void ILegendItemCollection.BeforeLoop(PaintMarkBase paintMark, bool reverse, bool visibleOnly, ref bool skip)
        {
            if (visibleOnly)
            {
                paintMark.m_firstPoint = Ambient.ScaleInfo.m_nScrollPos;
                // The visible range covers m_nNumMark points starting at the scroll position.
                paintMark.m_lastPoint = Ambient.ScaleInfo.m_nScrollPos + Ambient.ScaleInfo.m_nNumMark - 1;
            }
            else
            {
                // Covers every point from 0 to m_pointCount - 1, whatever the scroll position.
                paintMark.m_firstPoint = 0;
                paintMark.m_lastPoint = paintMark.m_scaleInfo.m_pointCount - 1;
            }
            // Swapping the ends makes the walk run from the last point back to the first.
            if (reverse)
                ChartUtil.Swap(ref paintMark.m_firstPoint, ref paintMark.m_lastPoint);
            paintMark.m_pointSign = reverse ? -1 : 1;
            // Starts one step before the first point, so the first NextItem lands on m_firstPoint.
            // For example, first 3 with sign 1 starts at 2, and first 7 with sign -1 starts at 8.
            paintMark.m_currentPoint = paintMark.m_firstPoint - paintMark.m_pointSign;
        }

        void ILegendItemCollection.AfterLoop(PaintMarkBase paintMark)
        {
        }

        bool ILegendItemCollection.NextItem(PaintMarkBase paintMark, bool reverse, out string key, out string text, out ILegendBoxItem item, out int index)
        {
            text = null;
            key = null;
            item = null;
            index = -1;
            // Ends the walk once the previous call returned m_lastPoint. With zero points, first
            // is 0, last is -1 and current starts at -1, so no item is produced; the reversed case
            // also starts on last and stops at once.
            if (paintMark.m_currentPoint == paintMark.m_lastPoint)
                return false;

            paintMark.m_currentPoint += paintMark.m_pointSign;
            index = paintMark.m_currentPoint;
            // Selects the point and builds its drawing objects before the marker shape is changed
            // below.
            paintMark.SelectPoint(-1, paintMark.m_currentPoint, false);
            paintMark.CreateGDIObjects(false);

            // Galleries without markers, and 3D galleries other than scatter, show a rectangle in
            // the legend.
            if ((paintMark.m_dwTypeProp & GalleryProp.Marker) == 0 ||
                (paintMark.IsFlag(AttributesFlags.Show3D) && paintMark.m_attributesThis.gallery != Gallery.Scatter))
                paintMark.m_attributesThis.markerShape = MarkerShape.Rect;

            // Text is chosen in this order: a custom label, then the formatted shared X value,
            // then the key label, then the numbered mask.
            if (HasLegends)
                text = customLabels[paintMark.m_currentPoint];
            else if (HasSharedXData(paintMark.m_scaleInfo))
                text = GetValueFormat().FormatNumber(paintMark.m_scaleInfo.m_data.X[paintMark.m_currentPoint]);

            if (HasKeyLegends)
                key = keyLabelCollection[paintMark.m_currentPoint];

            if (text == null)
                text = key;

            // The fallback uses a 1-based number. Point index 4 is formatted into the mask as 5,
            // and the key becomes "5" when no key label exists.
            if (text == null)
            {
                string mask = Ambient.GetStringFromTable("LegMask.Values");
                CultureInfo culture = Ambient.Culture;
                text = string.Format(culture, mask, paintMark.m_currentPoint + 1);
                if (key == null)
                    key = (paintMark.m_currentPoint + 1).ToString(culture);
            }
            return true;
        }

        /// <summary>
        /// Returns the text size and reports the key size through keySize. The branches follow the
        /// same label order as NextItem.
        /// </summary>
        Size ILegendItemCollection.GetTextExtent(IGraphicsEx graphics, Font font, out bool fixedWidth, out Size keySize)
        {
            // Key labels set both keySize and fixedWidth from their own measurement.
            if (HasKeyLegends)
            {
                keySize = keyLabelCollection.GetTextExtent(graphics, font, true, out fixedWidth);
            }
            else if (HasLegends || HasSharedXData(Ambient.ScaleInfo))
            {
                // Custom labels or shared X values leave the key size empty.
                keySize = Size.Empty;
            }
            else
            {
                // With no labels or shared X data, the key width is sized from maxValidated truncated
                // to int. It stands in for the widest point number.
                fixedWidth = true;
                string number = ((int)maxValidated).ToString(Ambient.Culture);
                keySize = graphics.MeasureString(number, font).ToSize();
            }

            // When custom labels exist, their measurement replaces any fixedWidth set above.
            if (HasLegends)
                return customLabels.GetTextExtent(graphics, font, true, out fixedWidth);

            // Shared X values are measured as formatted axis labels, and their width varies, so
            // fixedWidth is false.
            if (HasSharedXData(Ambient.ScaleInfo))
            {
                fixedWidth = false;
                return GetLabelExtent(graphics, font, true);
            }

            // The fallback measures the mask formatted with maxValidated truncated to int,
            // matching the numbered text NextItem produces.
            fixedWidth = true;
            string mask = Ambient.GetStringFromTable("LegMask.Values");
            string text = string.Format(Ambient.Culture, mask, (int)maxValidated);
            return graphics.MeasureString(text, font).ToSize();
        }

        /// <summary>
        /// Builds a resolver for the point index with -1 as the series, and adds Immediate to the
        /// mode; it always reports success.
        /// </summary>
        bool ILegendItemCollection.GetHighlightArgs(Chart chart, int index, HighlightEventArgs args)
        {
            args.Resolver = new SeriesPointResolver(chart, -1, index);
            args.Mode |= HighlightModes.Immediate;
            return true;
        }

        ILabelCollection ILegendItemCollection.Labels
        {
            get
            {
                // Prefers custom labels, then key labels. When both are null, the Labels property
                // creates and returns the custom collection.
                ILabelCollection labels = customLabels != null ? customLabels : keyLabelCollection;
                if (labels == null)
                    labels = Labels;
                return labels;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ValueFormat DataFormat
        {
            get
            {
                // Created on first access and kept for later calls.
                if (dataFormat == null)
                    dataFormat = new ValueFormat(Ambient);
                return dataFormat;
            }
        }

        [NotifyParentProperty(true)]
        [SfxDescription("Axis.ScaleUnit")]
        [DefaultValue(1d)]
        public double ScaleUnit
        {
            get { return scaleUnit; }
            set
            {
                // Zero is replaced by 1, so the stored unit is never zero; setting 0 stores 1.
                scaleUnit = value == 0d ? 1d : value;
                Repaint(repaintFlags | RepaintFlags.Scale | RepaintFlags.Layout);
            }
        }

        [SfxDescription("Axis.Step")]
        [NotifyParentProperty(true)]
        [DefaultValue(0d)]
        public double Step
        {
            get
            {
                // While IsAutoStep is true in design mode, the getter reports 0 and not the stored
                // setting.
                if (IsAutoStep && Ambient != null && Ambient.DesignMode)
                    return 0d;
                return stepSetting;
            }
            set
            {
                stepSetting = value;
                // A negative value is still stored, but it triggers no repaint.
                if (value >= 0d)
                    Repaint(RepaintFlags.Scale | RepaintFlags.Layout);
            }
        }

        [SfxDescription("Axis.MinorStep")]
        [DefaultValue(0d)]
        [NotifyParentProperty(true)]
        public double MinorStep
        {
            get
            {
                // In design mode a non-positive minor step reads as 0.
                if (minorStep <= 0d && Ambient != null && Ambient.DesignMode)
                    return 0d;
                return minorStep;
            }
            set
            {
                minorStep = value;
                Repaint(RepaintFlags.Scale | RepaintFlags.Layout);
            }
        }

        [NotifyParentProperty(true)]
        [DefaultValue(0d)]
        [SfxDescription("Axis.LogBase")]
        public double LogBase
        {
            get { return logBase; }
            set
            {
                logBase = value;
                // Adds the LogScale flag to the usual scale and layout flags.
                Repaint(repaintFlags | RepaintFlags.Scale | RepaintFlags.Layout | RepaintFlags.LogScale);
            }
        }

        [NotifyParentProperty(true)]
        [SfxDescription("Axis.Font")]
        public Font Font
        {
            // The font is resolved through the ambient object.
            get { return ambientFont.Get(Ambient); }
            set
            {
                ambientFont.Set(value);
                Repaint(repaintFlags | RepaintFlags.Layout);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public AxisStyles Style
        {
            get { return axisStyles; }
            set
            {
                axisStyles = value;
                Repaint(repaintFlags | RepaintFlags.Scale | RepaintFlags.Layout | RepaintFlags.LabelLayout);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public double PixelsPerUnit
        {
            // The getter returns the calculated value, while the setter writes pixelsPerUnit, the
            // field AutoScroll also reads and writes.
            get { return calculatedPixelsPerUnit; }
            set
            {
                pixelsPerUnit = value;
                Repaint(RepaintFlags.Scale | RepaintFlags.Layout);
            }
        }

        [SfxDescription("Axis.AutoScroll")]
        [DefaultValue(false)]
        [NotifyParentProperty(true)]
        public bool AutoScroll
        {
            // AutoScroll is true whenever pixelsPerUnit is non-zero. Enabling it keeps an existing
            // value or sets 40, and disabling it sets 0.
            get { return pixelsPerUnit != 0d; }
            set
            {
                if (value)
                {
                    if (pixelsPerUnit == 0d)
                        pixelsPerUnit = 40d;
                }
                else
                {
                    pixelsPerUnit = 0d;
                }
                Repaint(repaintFlags | RepaintFlags.Layout);
            }
        }

        [DefaultValue(1d)]
        [SfxDescription("Axis.LabelValue")]
        [NotifyParentProperty(true)]
        public double LabelValue
        {
            get { return labelValue; }
            set
            {
                // As with ScaleUnit, 0 is stored as 1.
                labelValue = value == 0d ? 1d : value;
                Repaint(repaintFlags | RepaintFlags.Scale | RepaintFlags.Layout);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public LabelCollection Labels
        {
            get
            {
                // Created on first access, so reading Labels makes HasLegends depend on later
                // additions.
                if (customLabels == null)
                    customLabels = CreateLabels();
                return (LabelCollection)customLabels;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public LabelCollection KeyLabels
        {
            get
            {
                if (keyLabelCollection == null)
                    keyLabelCollection = CreateLabels();
                return (LabelCollection)keyLabelCollection;
            }
        }

        [NotifyParentProperty(true)]
        [SfxDescription("Axis.LabelAngle")]
        public short LabelAngle
        {
            get { return labelAngle; }
            set
            {
                labelAngle = value;
                // The angle is normalized after it is stored. AutoLabelLayout is then cleared, so
                // the chosen angle is not overridden by automatic layout.
                GeometryMath.NormalizeAngle(ref labelAngle);
                axisStyles &= ~AxisStyles.AutoLabelLayout;
                Repaint(repaintFlags | RepaintFlags.Layout | RepaintFlags.LabelLayout);
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool AutoScale
        {
            get { return HasStyle(AxisStyles.AutoScale); }
            set { SetStyle(AxisStyles.AutoScale, value); }
        }

        [SfxDescription("Axis.Notify")]
        [NotifyParentProperty(true)]
        [DefaultValue(false)]
        public bool Notify
        {
            get { return HasStyle(AxisStyles.Notify); }
            set
            {
                SetStyle(AxisStyles.Notify, value);
                Repaint();
            }
        }

        [NotifyParentProperty(true)]
        [SfxDescription("Axis.FirstLabel")]
        [DefaultValue(0)]
        public int FirstLabel
        {
            get { return firstLabel; }
            set
            {
                firstLabel = value;
                Repaint(RepaintFlags.Layout);
            }
        }

        [NotifyParentProperty(true)]
        [SfxDescription("Axis.Staggered")]
        public bool Staggered
        {
            get { return HasStyle(AxisStyles.Show2Levels); }
            set
            {
                SetStyle(AxisStyles.Show2Levels, value);
                // Clears AutoLabelLayout for the same reason as LabelAngle.
                axisStyles &= ~AxisStyles.AutoLabelLayout;
                Repaint(repaintFlags | RepaintFlags.Scale | RepaintFlags.Layout | RepaintFlags.LabelLayout);
            }
        }

        [DefaultValue(false)]
        [SfxDescription("Axis.Inverted")]
        [NotifyParentProperty(true)]
        public bool Inverted
        {
            get { return HasStyle(AxisStyles.Inverted); }
            set
            {
                // When minSetting is double.MaxValue, limits are not swapped. Otherwise min and
                // max are swapped if their order disagrees with the new direction; for example,
                // min 0 and max 100 are swapped when inverting.
                if (minSetting != double.MaxValue)
                {
                    if (value ? minSetting < maxSetting : minSetting > maxSetting)
                        InvertLimits();
                }
                SetStyle(AxisStyles.Inverted, value);
                Repaint(RepaintFlags.Invalidate | RepaintFlags.Background | RepaintFlags.Data | RepaintFlags.Limits | RepaintFlags.Layout | RepaintFlags.Direction);
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int Separation
        {
            get { return separation; }
            set
            {
                separation = value;
                Repaint(repaintFlags | RepaintFlags.Layout);
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [SfxDescription("Axis.Line")]
        [NotifyParentProperty(true)]
        public Line Line
        {
            get { return line; }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public int ScrollPosition
        {
            get { return scrollOffset; }
            set
            {
                // Negative positions become 0, and an unchanged position returns without a
                // repaint.
                int position = value;
                if (position < 0)
                    position = 0;
                if (position == scrollOffset)
                    return;
                scrollOffset = position;
                // While repainting is disabled, only the stored offset changes.
                if (RepaintDisable == 0)
                {
                    ApplyScrollPosition(Ambient.ScaleInfo);
                    Repaint(RepaintFlags.Scale | RepaintFlags.Layout);
                }
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public int ScrollSize
        {
            get
            {
                // Updates the scale info before reading scrollPageCount.
                Ambient.UpdateScaleInfo(null, false, Rectangle.Empty);
                return scrollPageCount;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Horizontal
        {
            get
            {
                // Without an ambient, the direction comes from whether the axis is primary.
                if (Ambient == null)
                    return !isPrimary;
                return IsHorizontal(Ambient.ScaleInfo);
            }
        }
    }
}
