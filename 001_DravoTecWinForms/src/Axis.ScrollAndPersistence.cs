/*
 * Persists an axis's settings, controls which part of its scale is in view, and builds the scale
 * provider used when the axis is drawn. Serialize both saves and loads, using psBase.Flags and
 * bSaving to tell the two apart. Each group of settings is gated by its own FileContents bit.
 * SetScrollView clamps a requested range to the validated range, stores it as minView/maxView and
 * repaints; Zoom and ZoomOff wrap it so that the pixelsPerUnit in force before zooming can be
 * restored. The axisStyles bit field is shared by HasStyle, SetStyle, Serialize and the
 * ShouldSerialize checks, and DrawAxis runs its update steps in a fixed order before it measures,
 * lays out and scrolls the axis.
 */
namespace DravoTec.WinForms {
    using Internal;
    using Internal.Highlight;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;

    public abstract partial class Axis : AxisSectionBase, IPersistable, ILegendItemCollection, IScrollBarContainer, IUIObjPaint, IUIObjectTrack, IHighlightObject, IRequiresAmbient, IRequiresIndex, IDisposable {

        /// <summary>
        /// bPermanent becomes isPrimary, which later makes DrawAxis measure along panelHeight
        /// instead of panelWidth and drives the 0.5 narrowing in GetScrollView; bNear only chooses
        /// the starting position, Near or Far.
        /// </summary>
        internal Axis(bool bPermanent, bool bNear)    // constructor
        {
            isPrimary = bPermanent;
            labelsFormat = new ValueFormat(Ambient);
            // scaleUnit, labelValue, separation, lineSpacing, maxSizePercentage and labelTrimming
            // start at the same values that Serialize passes as their defaults.
            scaleUnit = labelValue = 1;
            axisStyles = AxisStyles.Default;
            // Setting min to +MaxValue and max to -MaxValue leaves the validated range empty until
            // it is computed. minSetting
            // and maxSetting, which hold the saved Min and Max, start at the same sentinels that
            // Serialize treats as defaults.
            minValidated = minSetting = double.MaxValue;
            maxValidated = maxSetting = -double.MaxValue;
            calculatedPixelsPerUnit = 1;
            separation = 4;

            axisPosition = bNear ? AxisPosition.Near : AxisPosition.Far;
            ambientFont = new AmbientFont();
            line = new Line(ElementColor.Color);
            // Stays -1 until IRequiresIndex.SetIndex assigns a position.
            axisIndex = -1;

            lineSpacing = 1.5;
            dataPosition = double.NaN;
            maxSizePercentage = 100;
            labelTrimming = System.Drawing.StringTrimming.None;
        }

        /// <summary>
        /// Serves both directions: each psBase.Serialize call with a ref field reads into that
        /// field or writes from it, and calls that return an object replace the field with the
        /// result. A group is only handled when its bit is set in psBase.FileContents.
        /// </summary>
        void IPersistable.Serialize(bool bSaving, IPersistBase psBase) {
            FileContents rcFileContents = (FileContents)psBase.FileContents;
            // Snapshot taken before anything is loaded, so that the Hide bit can be put back if
            // the Scale group is absent from the file.
            AxisStyles style = this.axisStyles;
            // Index is handled whatever the content flags, with its current value as the default.
            psBase.Serialize("Index", ref this.axisIndex, this.axisIndex);

            if((rcFileContents & FileContents.General) != 0) {
                // Serialize the style of the axis
                axisStyles = (AxisStyles)psBase.Serialize("Style", axisStyles, AxisStyles.Default);

                // Serialize the modifiable attributes of the axis style
                if((psBase.Flags & PersistFlags.Load) != 0) {
                    // On load, named boolean attributes each patch one bit of the Style value just
                    // read. The bits are gathered in styleBits and stored back to axisStyles only
                    // after all six updates.
                    uint styleBits = (uint) axisStyles;
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "AutoScale", styleBits, (uint) AxisStyles.AutoScale, true, true);
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "Notify", styleBits, (uint) AxisStyles.Notification, false, true);
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "Visible", styleBits, (uint)AxisStyles.Hide, true, false);
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "ForceZero", styleBits, (uint) AxisStyles.ForceZero, true, true);
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "Staggered", styleBits, (uint) AxisStyles.Staggered, false, true);
                    styleBits = ChartUtil.UpdateStyleAttribute(psBase, "Inverted", styleBits, (uint) AxisStyles.Inverted, false, true);
                    this.axisStyles = (AxisStyles) styleBits;
                }

                labelsFormat = (ValueFormat)psBase.Serialize("LabelsFormat", this.labelsFormat, "ValueFormat", ObjFlags.None);
                this.dataFormat = (ValueFormat)psBase.Serialize("DataFormat", this.dataFormat, "ValueFormat", ObjFlags.None);
                psBase.Serialize("LogBase", ref logBase, 0.0);
                psBase.Serialize("LabelAngle", ref labelAngle, (short)0);
                base.SerializeSectionBase(psBase);
                psBase.Serialize("FirstLabel", ref this.firstLabel, 0);
                line = (Line)psBase.Serialize("Line", line, "Line", ObjFlags.CreateThruAmbient);

                // The default position comes from DefaultsToNear(), not from the bNear given to
                // the constructor.
                axisPosition = (AxisPosition)psBase.Serialize("Position", axisPosition, DefaultsToNear() ? AxisPosition.Near : AxisPosition.Far);
                psBase.Serialize("Separation", ref separation, 4);
                psBase.Serialize("LineSpacing", ref lineSpacing, 1.5);
                // MaxSizePercentage and LabelTrimming exist only from file version 5 on; with an
                // older file both fields keep their current values.
                if(psBase.FileVersion >= 5) {
                    psBase.Serialize("MaxSizePercentage", ref maxSizePercentage, 100);
                    labelTrimming = (System.Drawing.StringTrimming)psBase.Serialize("LabelTrimming", labelTrimming, System.Drawing.StringTrimming.None);
                }
            }

            if((rcFileContents & FileContents.Text) != 0) {
                customLabels = (ILabelCollection)psBase.Serialize("Labels", customLabels, "LabelCollection", ObjFlags.CreateIfMissing);
                keyLabelCollection = (ILabelCollection)psBase.Serialize("KeyLabels", keyLabelCollection, "LabelCollection", ObjFlags.CreateIfMissing);
                // After loading, both label collections take UseData from the current scale type.
                // The casts require the concrete LabelCollection type.
                if(!bSaving) {
                    if(customLabels != null) { ((LabelCollection)customLabels).UseData = IsDataScale(); }
                    if(keyLabelCollection != null) { ((LabelCollection)keyLabelCollection).UseData = IsDataScale(); }
                }
            }

            if((rcFileContents & FileContents.Fonts) != 0) {
                ambientFont.Serialize("Font", psBase);
            }

            // Save the scale values
            if((rcFileContents & FileContents.Scale) != 0) {
                // With AutoScale clear, Min and Max use the constructor sentinels as defaults.
                // With AutoScale set, the current minSetting and maxSetting are passed as their
                // own defaults.
                if((axisStyles & AxisStyles.AutoScale) == 0) {
                    psBase.Serialize("Min", ref minSetting, double.MaxValue);
                    psBase.Serialize("Max", ref maxSetting, -double.MaxValue);
                } else {
                    psBase.Serialize("Min", ref minSetting, minSetting);
                    psBase.Serialize("Max", ref maxSetting, maxSetting);
                }
                // The default is 0 for a non-negative step and the value itself for a negative
                // one, e.g. stepSetting -1 gives default -1. MinorStep follows the same rule.
                psBase.Serialize("Step", ref stepSetting, stepSetting >= 0 ? 0 : stepSetting);
                psBase.Serialize("MinorStep", ref minorStep, minorStep >= 0 ? 0 : minorStep);
                psBase.Serialize("ScaleUnit", ref scaleUnit, 1);
                psBase.Serialize("LabelValue", ref labelValue, 1);
                psBase.Serialize("PixelsPerUnit", ref pixelsPerUnit, 0.0);
                if(!bSaving) {
                    // On load with no array yet, an empty one is supplied because
                    // NotCreateIfMissing does not create it. The check below turns an empty result
                    // back into null, so a file without steps leaves customSteps null.
                    if(customSteps == null && (psBase.Flags & PersistFlags.Load) != 0) {
                        customSteps = new double[0];
                    }
                }
                customSteps = (double[])psBase.Serialize("CustomSteps", customSteps, string.Empty, ObjFlags.NotCreateIfMissing);
                if(customSteps != null && customSteps.Length == 0) {
                    customSteps = null;
                }
            } else {
                if(!bSaving) {
                    // Without the Scale group, only the Hide bit reverts to its pre-load state;
                    // all other bits come from the loaded Style.
                    axisStyles = (axisStyles & ~AxisStyles.Hide) | (style & AxisStyles.Hide);
                }
            }

            if((rcFileContents & FileContents.ScrollZoomInfo) != 0) {
                psBase.Serialize("ScrollPosition", ref scrollOffset, 0);
                psBase.Serialize("Zoomed", ref zoomed, false);
                psBase.Serialize("PixelsPerUnitBeforeZoom", ref pixelsPerUnitBeforeZoom, 0.0);
            }

            if((rcFileContents & FileContents.Titles) != 0) {
                title = (Title)psBase.Serialize("Title", title, "Title", ObjFlags.None);
            }

            if((rcFileContents & FileContents.AxisSections) != 0) {
                sections = (AxisSectionCollection)psBase.Serialize("Sections", sections, "AxisSectionCollection", ObjFlags.CreateIfMissing);
                if(!bSaving) {
                    if(sections != null) {
                        // A freshly loaded collection is linked back to this axis. The same is
                        // done for custom grid lines below.
                        sections.Axis = this;
                    }
                }
            }

            // Custom grid lines are gated by a raw bit tested directly on psBase.FileContents
            // rather than by a named FileContents member.
            if((psBase.FileContents & 0x8000) != 0) {
                customGridLines = (CustomGridLineCollection)psBase.Serialize("CustomGridlines", customGridLines, "CustomGridLineCollection", ObjFlags.CreateIfMissing);
                if(!bSaving) {
                    if(customGridLines != null) {
                        customGridLines.Axis = this;
                    }
                }
            }
        }

        void IDisposable.Dispose() {
            // Calls ExitLegendItem and ExitScrollBar before disposing the owned grid lines, title,
            // font and embedded scroll bar.
            ExitLegendItem();
            ExitScrollBar();
            DisposeCustomGridLines();
            ChartUtil.SafeDispose(title);
            ambientFont.Dispose();
            ChartUtil.SafeDispose(embeddedScrollBar);
            ChartUtil.SafeDispose(title);
        }

        void IRequiresAmbient.SetAmbient(IAmbient pdOwner) {
            // Pushes the new owner down to every child object that depends on it, then re-points
            // the title's Owner at this axis.
            base.SetAmbient(pdOwner);
            AmbientUtils.SetAmbient(this.customGridLines, pdOwner);
            AmbientUtils.SetAmbient(this.customLabels, pdOwner);
            AmbientUtils.SetAmbient(this.keyLabelCollection, pdOwner);
            AmbientUtils.SetAmbient(title, pdOwner);
            AmbientUtils.SetAmbient(line, pdOwner);
            AmbientUtils.SetAmbient(labelsFormat, pdOwner);
            AmbientUtils.SetAmbient(dataFormat, pdOwner);
            AmbientUtils.SetAmbient(sections, pdOwner);
            if(title != null) {
                title.Owner = (IUIObject)this;
            }
        }

        void IRequiresIndex.SetIndex(int index) {
            axisIndex = index;
        }

        /// <summary>
        /// Defines whether the flags are enabled in the <see cref="Style"/> property.
        /// </summary>
        /// <param name="flags">The <see cref="AxisStyles"/> to examine.</param>
        /// <returns>True if any of the flags is enabled, false otherwise.</returns>
        private bool HasStyle(AxisStyles flags) {
            // True when any one of the given bits is set, e.g. HasStyle(AutoScale | Hide) is true
            // if only Hide is on.
            return (axisStyles & flags) != 0;
        }

        /// <summary>
        /// Allows the flags listed in the first parameter to be either enabled or disabled.
        /// </summary>
        /// <param name="values">The <see cref="AxisStyles"/> to set.</param> <param name="enable">If
        /// true, the axis styles <paramref name="values" /> are enabled; otherwise they will be disabled.</param>
        private void SetStyle(AxisStyles values, bool enable) {
            // Sets or clears all bits in values at once; other bits are left as they are.
            if(enable) {
                axisStyles |= values;
            } else {
                axisStyles &= ~values;
            }
        }

        internal void DisposeCustomGridLines() {
            // Nulling the field after disposal makes a second call a no-op, and the
            // CustomGridLines getter then builds a new collection.
            if(customGridLines != null) {
                ((IDisposable)customGridLines).Dispose();
                customGridLines = null;
            }
        }

        #region Axis scale properties

        /// <summary>
        /// Gets or sets the validated minimum value for the axis.
        /// </summary>
        protected double MinValidated {
            get { return minValidated; }
            set { minValidated = value; }
        }

        /// <summary>
        /// Gets or sets the validated maximum value for the axis.
        /// </summary>
        protected double MaxValidated {
            get { return maxValidated; }
            set { maxValidated = value; }
        }

        /// <summary>
        /// Gets or sets the minimum scroll view value for the axis.
        /// </summary>
        protected double MinView {
            get { return minView; }
            set { minView = value; }
        }

        /// <summary>
        /// Gets or sets the maximum scroll view value for the axis.
        /// </summary>
        protected double MaxView {
            get { return maxView; }
            set {
                maxView = value;
            }
        }

        protected double CalculatedPixelsPerUnit {
            get { return calculatedPixelsPerUnit; }
            set { calculatedPixelsPerUnit = value; }
        }

        /// <summary>
        /// Sets the portion of the axis that is in view.
        /// </summary>
        public void SetScrollView(double min, double max) {

            RepaintFlags flags = RepaintFlags.None;
            ScaleInfoBase si;

            // Scale info is refreshed first so that ScaleInfo reflects current data before the
            // category test and the clamping.
            Ambient.UpdateScaleInfo(null, false, System.Drawing.Rectangle.Empty);
            si = Ambient.ScaleInfo;

            // A category scale widens the request by half a unit on each side, e.g. 2..5 becomes
            // 1.5..5.5.
            if(IsCategoryScale(si.m_bUseXData)) {
                min -= 0.5;
                max += 0.5;
            }

            // For a reversed validated range the request is widened instead of clamped, and any
            // request that ends with min <= max returns unchanged. With the constructor sentinels,
            // a request of 2..5 returns at once and only a reversed one such as 5..2 goes on.
            if(minValidated > maxValidated) {
                min = Math.Min(min, minValidated);
                max = Math.Max(max, maxValidated);
                if(min <= max) {
                    return;
                }
            } else {
                // Normal case: clamp to the validated range. With validated 0..100, a request of
                // -10..50 becomes 0..50; a request of 120..150 gives 120..100 and returns without
                // change.
                min = Math.Max(min, minValidated);
                max = Math.Min(max, maxValidated);
                if(min >= max) {
                    return;
                }
            }

            // The view limits are stored through GetLogValue, not as the raw values passed in.
            minView = GetLogValue(min);
            maxView = GetLogValue(max);

            // Clears any fixed pixelsPerUnit and turns autoScale on before repainting.
            pixelsPerUnit = 0;
            autoScale = true;
            flags = RepaintFlags.UpdateMetrics | RepaintFlags.UpdateManager;

            // A data scale shown in the legend also needs the X and Y metrics updated.
            if(IsDataScale() && ((ILegendItemCollection)this).ShowInLegend) {
                flags |= RepaintFlags.UpdateMetricsX | RepaintFlags.UpdateMetricsY;
            }
            this.Repaint(flags);
        }

        /// <summary>
        /// Gets the minimum and maximum values currently displayed (that are in view).
        /// </summary>
        public void GetScrollView(out double min, out double max) {
            GetView(out min, out max, false);
            // A non-primary axis on a chart without X data is narrowed by 0.5 on each side, e.g. a
            // view of 1.5..5.5 is reported as 2..5.
            if(!isPrimary && !Ambient.ScaleInfo.UseXData) {
                min += 0.5;
                max -= 0.5;
            }
        }

        /// <summary>
        /// Similar to SetScrollView(double min, double max), remembering the settings so that
        /// ZoomOff can restore them.
        /// </summary>
        public void Zoom(double min, double max) {
            // Only the first Zoom saves pixelsPerUnit, so after nested zooms ZoomOff restores the
            // value from before any zooming. The save must come before SetScrollView, which sets
            // pixelsPerUnit to 0.
            if(!zoomed) {
                zoomed = true;
                pixelsPerUnitBeforeZoom = pixelsPerUnit;
            }
            SetScrollView(min, max);
            AdjustScaleRange();
        }

        /// <summary>
        /// Restores the settings saved by Zoom.
        /// </summary>
        public void ZoomOff() {
            RepaintFlags flags = RepaintFlags.None;

            // Calling ZoomOff when not zoomed does nothing. It does not reset minView/maxView
            // itself; it restores pixelsPerUnit and repaints with the Zoom flag.
            if(!zoomed) {
                return;
            }
            pixelsPerUnit = pixelsPerUnitBeforeZoom;
            zoomed = false;
            flags = RepaintFlags.UpdateMetrics | RepaintFlags.UpdateManager | RepaintFlags.Zoom;
            if(IsDataScale()) {
                flags |= RepaintFlags.UpdateScroll;
            }
            this.Repaint(flags);
        }

        #endregion

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeFont() {
            // The font is written only when it has been set on the axis rather than inherited from
            // the ambient.
            return !ambientFont.IsFromAmbient;
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeStaggered() {
            // Staggered and LabelAngle are not written while AutoLabelLayout is on.
            return Staggered && !HasStyle(AxisStyles.AutoLabelLayout);
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeLabelAngle() {
            return labelAngle != 0 && !HasStyle(AxisStyles.AutoLabelLayout);
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeSections() {
            // Sections, like custom grid lines below, are written only when non-empty and when no
            // ambient with extensions is present.
            return sections != null && sections.Count > 0 && (Ambient == null || !Ambient.HasExtensions);
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeCustomGridLines() {
            return customGridLines != null && customGridLines.Count != 0 && (Ambient == null || !Ambient.HasExtensions);
        }

        /// <summary>
        /// Gets or sets the distance between lines of labels.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public double LineSpacing {
            get { return lineSpacing; }
            set {
                lineSpacing = value;
                // The axis's own repaintFlags are added to UpdateMetrics here and in
                // MaxSizePercentage, but not in LabelTrimming.
                this.Repaint(RepaintFlags.UpdateMetrics | repaintFlags);
            }
        }

        /// <summary>
        /// Gets or sets the percentage of the plot area that labels may occupy (e.g. 50 means 50%).
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public int MaxSizePercentage {
            get { return maxSizePercentage; }
            set {
                maxSizePercentage = value;
                this.Repaint(RepaintFlags.UpdateMetrics | repaintFlags);
            }
        }

        /// <summary>
        /// Gets or sets the trimming style to use for labels.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public System.Drawing.StringTrimming LabelTrimming {
            get { return labelTrimming; }
            set {
                labelTrimming = value;
                this.Repaint(RepaintFlags.UpdateMetrics);
            }
        }

        /// <summary>
        /// Gets or sets the custom steps of the axis.
        /// </summary>
        /// <remarks>The array is copied; null removes the custom steps.</remarks>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public double[] CustomSteps {
            get {
                // Returns the stored array itself, so edits made through it reach the axis without
                // any repaint.
                return customSteps;
            }
            set {
                // The setter copies the input, so later changes to the caller's array have no
                // effect. An empty array is stored as it is, and CreateDataProvider then uses
                // CustomStepsProvider with no steps.
                if(value == null) {
                    customSteps = null;
                } else {
                    customSteps = new double[value.Length];
                    value.CopyTo(customSteps, 0);
                }
                Repaint(RepaintFlags.UpdateMetrics | RepaintFlags.UpdateManager);
            }
        }

        [Editor("DravoTec.Designer.CfxCollectionEditor,DravoTec.Designer, Version=7.0.2664.18405", typeof(UITypeEditor))]
        [SfxDescription("Axis.CustomGridLines")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public CustomGridLineCollection CustomGridLines {
            get {
                // Created on first access and bound to the current ambient and this axis.
                if(customGridLines == null) {
                    customGridLines = new CustomGridLineCollection(Ambient, this);
                }
                return customGridLines;
            }
        }

        [Editor("DravoTec.Designer.CfxCollectionEditor,DravoTec.Designer, Version=7.0.2664.18405", typeof(UITypeEditor))]
        [SfxDescription("Axis.Sections")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public AxisSectionCollection Sections {
            get {
                // Created on first access in the same way as CustomGridLines.
                if(sections == null) {
                    sections = new AxisSectionCollection(Ambient, this);
                }
                return sections;
            }
        }

        #region Axis positioning

        /// <summary>
        /// Returns the offset of the axis area from its minimum side.
        /// </summary>
        protected int PaneOffsetFromMin { get { return paneOffsetFromMin; } }

        protected void UpdateScrollSize(int value) {
            this.scrollPageCount = value;
        }

        internal void DrawAxis(ScaleInfoBase si, IGraphicsEx graphEx, int panelWidth, int panelHeight, int iPaneWidth, int iPaneHeight) {
            int width;

            // Extended attributes and metrics are brought up to date before the data provider is
            // rebuilt and the pane size is set, and all of this happens before any layout below.
            UpdateExtendedAttributes(si);
            UpdateMetrics(si);
            UpdateDataProvider(si);
            SetPaneSize(iPaneWidth, iPaneHeight);

            // The primary axis measures its length along panelHeight and any other axis along
            // panelWidth.
            if(isPrimary) {
                width = panelHeight;
            } else {
                width = panelWidth;
            }

            // Example: panelHeight 400, paneOffsetFromMin 30 and endPadding 10 leave a width of
            // 360 for a primary axis.
            width -= paneOffsetFromMin + endPadding; // available width for the axis

            // Grids and label parameters are built only for a visible axis; a hidden one has its
            // scroll bar deleted instead.
            if(Visible) {
                CreateGrids(si, graphEx, width, false);
                RefreshAxisLabelsParameters(si, width, false);
            } else {
                DeleteScrollBar();
            }

            // The axis length is updated whether or not the axis is visible.
            UpdateAxisLength(width, false);

            if(ShouldShowScrollBar(si)) {
                UpdateScrollBar(si, width);
            }

            // The bits of repaintFlags are merged into the scale info's used margins through an
            // int cast.
            si.m_usedMargins = (UsedMargins)((int)si.m_usedMargins | (int)repaintFlags);
        }

        private void UpdateDataProvider(ScaleInfoBase si) {
            // With a null graph, values and point count come from the scale info.
            axisData = CreateDataProvider(si, null);
        }

        internal IAxisScale CreateDataProvider(ScaleInfoBase si, IData graph) {
            IDataArray values;
            int count;

            // Custom steps override everything else, including date formats and graph data.
            if(customSteps != null) {
                return new CustomStepsProvider(this, customSteps);
            }

            if(graph != null) {
                values = graph.X;
                count = graph.Points;
            } else {
                // X values are used only for a data scale on a chart that supplies X data.
                // Otherwise the provider gets null values.
                values = (IsDataScale() && si.m_bUseXData) ? si.m_data.X : null;
                // The count is read from Ambient.ScaleInfo, not from the si argument.
                count = Ambient.ScaleInfo.m_pointCount;
            }

            // Formats at or above Date use a date scale, but only while the axis has no labels;
            // otherwise the logarithmic provider is used.
            if(labelsFormat.Format >= AxisFormat.Date) {
                ILabelCollection labels = GetLabels();
                if(labels.IsEmpty) {
                    return new DateAxisScale(this, values, count);
                }
            }
            return new LogarithmicAxisScale(this, values, count);
        }

        internal void SetScrollOffset(double value) {
            paddingSize = value;
        }

        #endregion
    }
}
