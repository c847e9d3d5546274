/*
 * Manages the chart's appearance state and how changes to it are scheduled for repaint.
 * ApplyAttributeChanges reads a set of AttributeChanges bits and tears down or rebuilds each
 * matching group of attributes. When the disposing flag is set it only releases objects; otherwise
 * it installs default border, background and commands. AddPendingUpdates widens repaint flags into
 * the full set of dependent updates and accumulates them in scaleInfo. The public properties
 * (antialiasing, gallery, extra styles) change their backing state and then call Repaint with the
 * flags that matter for that change.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace DravoTec.WinForms {
	public partial class Chart {
        const DravoTec.WinForms.Internal.RepaintFlags BackgroundRepaintFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x102020;
        const DravoTec.WinForms.Internal.RepaintFlags AttributesChangedFlag = (DravoTec.WinForms.Internal.RepaintFlags)0x2000000;
        const DravoTec.WinForms.Internal.RepaintFlags StructureChangedFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x204000;
        const DravoTec.WinForms.Internal.RepaintFlags DataChangedFlag = (DravoTec.WinForms.Internal.RepaintFlags)0x1000;
        const DravoTec.WinForms.Internal.RepaintFlags DataDependentFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x2F;
        const DravoTec.WinForms.Internal.RepaintFlags LayoutSourceFlags = (DravoTec.WinForms.Internal.RepaintFlags)0xCF;
        const DravoTec.WinForms.Internal.RepaintFlags LayoutChangedFlag = (DravoTec.WinForms.Internal.RepaintFlags)0x10;
        const DravoTec.WinForms.Internal.RepaintFlags AntialiasingRepaintFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x110020;
        const DravoTec.WinForms.Internal.RepaintFlags GalleryPendingFlags = (DravoTec.WinForms.Internal.RepaintFlags)0xF0000;
        const DravoTec.WinForms.Internal.RepaintFlags GalleryRepaintFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x1F003F;
        const DravoTec.WinForms.Internal.RepaintFlags ExtraStyleRepaintFlags = (DravoTec.WinForms.Internal.RepaintFlags)0x30;

        const DravoTec.WinForms.Internal.SmoothFlags NoSmoothing = 0;
        const DravoTec.WinForms.Internal.SmoothFlags TextSmoothing = (DravoTec.WinForms.Internal.SmoothFlags)8;
        const DravoTec.WinForms.Internal.SmoothFlags FullSmoothing = (DravoTec.WinForms.Internal.SmoothFlags)11;

        const ChartStyles StructureStyle = (ChartStyles)2;
        const ChartStyles ScalingStyle = (ChartStyles)1024;

        const DravoTec.WinForms.Adornments.GradientType DefaultGradientType = (DravoTec.WinForms.Adornments.GradientType)1;
        const DravoTec.WinForms.Adornments.ImageBorderType DefaultBorderType = (DravoTec.WinForms.Adornments.ImageBorderType)18;

        /// <summary>
        /// Resets every attribute group whose bit is set in changes, in a fixed order, and reads
        /// the Disposing bit of internalFlags once up front. Layout is suppressed through
        /// frame.IgnoreLayout for the whole run, so the clearing steps below do not trigger layout
        /// in between.
        /// </summary>
        void ApplyAttributeChanges(AttributeChanges changes) {
            bool disposing = (internalFlags & ChartInternalFlags.Disposing) != 0;

            if (frame != null)
                frame.IgnoreLayout++;

            // new data containers
            if ((changes & AttributeChanges.a) != 0) {
                // Both fields are given the same new DataValues instance, so later reads through
                // chartData and dataValues see the same data.
                chartData = dataValues = new DataValues(this);
            }

            // series attributes
            if ((changes & AttributeChanges.SeriesAttributes) != 0) {
                if (seriesAttributes != null) {
                    ((IDisposable)seriesAttributes).Dispose();
                    seriesAttributes.Clear();
                    seriesAttributes = null;
                }
                // Clearing series attributes also forces the point attribute block below to run.
                // Resetting MultiMask makes HasMultiAttributes report false until the mask is set
                // again.
                changes |= AttributeChanges.PointAttributes;
                if (globalAttributes != null) {
                    globalAttributes.MultiMask = 0;
                }
            }

            // point attributes
            if ((changes & AttributeChanges.PointAttributes) != 0) {
                if (pointAttributes != null) {
                    ((IDisposable)pointAttributes).Dispose();
                    pointAttributes.Clear();
                    pointAttributes = null;
                }
            }

            // conditional attributes
            if ((changes & AttributeChanges.ConditionalAttributes) != 0) {
                if (conditionalAttributes != null) {
                    ((IDisposable)conditionalAttributes).Dispose();
                    conditionalAttributes.Clear();
                    conditionalAttributes = null;
                }
            }

            // Clears the panes and the X axis collection together.
            if ((changes & AttributeChanges.Panes) != 0) {
                panes.Clear();
                axisXCollection.Clear();
            }

            // axes
            if ((changes & (AttributeChanges.Axes | AttributeChanges.CustomGridLines)) != 0) {
                // Titles, texts and axes all go through this.GetAxes(true) and skip nothing, so every
                // axis it returns is reset, including those not yet laid out.
                Axis[] axes = this.GetAxes(true);
                for (int i = 0; i < axes.Length; ++i) {
                    Axis axis = axes[i];
                    if ((changes & AttributeChanges.Axes) != 0)
                        axis.Reset();
                    if ((changes & AttributeChanges.CustomGridLines) != 0)
                        axis.DisposeCustomGridLines();
                }
            }

            // titles
            if ((changes & AttributeChanges.Titles) != 0) {
                if (titles != null) {
                    ((IDisposable)titles).Dispose();
                    titles.Clear();
                    titles = null;
                }
            }

            // texts
            if ((changes & AttributeChanges.Texts) != 0) {
                // Text is cleared on the series attributes only if they still exist, because the
                // series block above may already have set them to null.
                if (seriesAttributes != null)
                    seriesAttributes.ClearText();

                Axis[] axes = this.GetAxes(true);
                for (int i = 0; i < axes.Length; ++i) {
                    axes[i].ClearText();
                }
            }

            // chart tools
            if ((changes & AttributeChanges.Tools) != 0) {
                // Only drops these references. The personalize attributes are disposed only while
                // the chart itself is disposing.
                mainToolBar = null;
                altToolBar = null;
                dataGrid = null;
                legendBox = null;
                if (personalizeAttributes != null && disposing)
                    personalizeAttributes.Dispose();
                highlightState = null;
                this.ReleaseTools(disposing);
            }

            // background and border
            if ((changes & AttributeChanges.BackgroundAndBorder) != 0) {
                // When disposing, each adornment is disposed and nulled. Otherwise the defaults
                // are reinstalled, and each setter also triggers its own repaint.
                if (disposing) {
                    ChartUtil.SafeDispose(Background);
                    Background = null;
                    ChartUtil.SafeDispose(Border);
                    Border = null;
                    ChartUtil.SafeDispose(adornment);
                    adornment = null;
                } else {
                    SetDefaultBorder();
                    SetDefaultBackground();
                }
            }

            // commands
            if ((changes & AttributeChanges.Commands) != 0) {
                if (commands != null) {
                    commands.Dispose();
                    commands = null;
                }
                // New commands are pushed to the toolbars that still exist. If the Tools bit was
                // also set, both toolbar fields are already null at this point and nothing is
                // pushed.
                if (!disposing) {
                    this.CreateCommands(false, false, false);
                    if (mainToolBar != null)
                        ((DravoTec.WinForms.Internal.IToolBar)mainToolBar).Commands = commands;
                    if (altToolBar != null)
                        ((DravoTec.WinForms.Internal.IToolBar)altToolBar).Commands = commands;
                }
            }

            // extensions
            if (extensions != null && (changes & AttributeChanges.Extensions) != 0) {
                // While disposing, the list is copied and emptied with RemoveAll(false), and then
                // each copied entry that is IDisposable is disposed. Otherwise RemoveAll(true) is
                // used. In both cases the collection reference is dropped.
                if (disposing) {
                    object[] list = new object[extensions.Count];
                    extensions.CopyTo(list, 0);

                    // remove all extensions without calling the Dispose method
                    extensions.RemoveAll(false);

                    for (int i = 0; i < list.Length; ++i) {
                        IDisposable disposable = list[i] as IDisposable;
                        if (disposable != null)
                            disposable.Dispose();
                    }
                } else {
                    extensions.RemoveAll(true);
                }
                extensions = null;
            }

            // data source settings
            if ((changes & AttributeChanges.DataSourceSettings) != 0) {
                if (disposing)
                    ChartUtil.SafeDispose(dataSourceSettings);
                dataSourceSettings = null;
            }

            // Ends the layout suppression started at the top.
            if (frame != null)
                frame.IgnoreLayout--;
        }

        /// <summary>
        /// Zooms all axes to the specified rectangle.
        /// </summary>
        /// <param name="x">Left coordinate of the zoom rectangle.</param>
        /// <param name="y">Top coordinate of the zoom rectangle.</param>
        /// <param name="x1">Right coordinate of the zoom rectangle.</param>
        /// <param name="y1">Bottom coordinate of the zoom rectangle.</param>
        internal void ZoomToRectangle(int x, int y, int x1, int y1) {
            // allow the host to intercept the actual zoom coordinates
            UserZoomingEventArgs args = new UserZoomingEventArgs(x, y, x1, y1);
            // If a handler sets Handled, nothing is zoomed and UserZoom is not raised.
            OnUserZooming(args);
            if (args.Handled)
                return;

            // On a horizontal chart the screen axes are exchanged, so x and y then refer to the
            // category and value directions.
            if (scaleInfo.m_bHorizontal) {
                ChartUtil.Swap(ref x, ref y);
                ChartUtil.Swap(ref x1, ref y1);
            }

            // Orders the corners: non-horizontal ends with x <= x1 and y <= y1, horizontal with x
            // >= x1 and y >= y1. Example, vertical drag from (200,50) to (100,150) gives x=100,
            // x1=200, y=50, y1=150.
            if (scaleInfo.m_bHorizontal ? x < x1 : x > x1)
                ChartUtil.Swap(ref x, ref x1);
            if (scaleInfo.m_bHorizontal ? y < y1 : y > y1)
                ChartUtil.Swap(ref y, ref y1);

            // Wraps all axis zooms in one update, so the chart refreshes once at EndUpdate rather
            // than once per axis.
            BeginUpdate();

            Axis[] axes = this.GetAxes(true);
            for (int i = 0; i < axes.Length; ++i) {
                Axis axis = axes[i];
                if (axis == null)
                    continue;

                double min, max;
                // For Y axes the minimum comes from y1 and the maximum from y. In the example
                // above, pixel 150 gives min and pixel 50 gives max.
                if (axis.YAxis) {
                    min = axis.PixelToValue(y1);
                    max = axis.PixelToValue(y);
                } else {
                    min = axis.PixelToValue(x);
                    max = axis.PixelToValue(x1);
                    // Without X data and date labels, the X range is snapped inward to whole
                    // values, e.g. 2.3..5.8 becomes 3..5.
                    if (!scaleInfo.m_bUseXData && !axis.LabelsFormat.IsDateTime) {
                        min = GeometryMath.CeilingTolerant(min);
                        max = GeometryMath.FloorTolerant(max);
                    }
                }
                axis.Zoom(min, max);
            }

            EndUpdate();
            // Raised only after EndUpdate, so handlers see the zoomed state.
            OnUserZoom(EventArgs.Empty);
        }

        /// <summary>
        /// Gives raw read and write access to internalFlags. Setting it replaces every bit,
        /// including Disposing and IgnoreBackground.
        /// </summary>
        internal ChartInternalFlags InternalFlag {
            get {
                return internalFlags;
            }
            set {
                internalFlags = value;
            }
        }

        /// <summary>
        /// Gets or sets whether or not to ignore the background adornment.
        /// </summary>
        internal bool IgnoreBackground {
            get {
                return (internalFlags & ChartInternalFlags.IgnoreBackground) != 0;
            }
            // Sets or clears only the IgnoreBackground bit and leaves the other flags unchanged.
            set {
                if (value)
                    internalFlags |= ChartInternalFlags.IgnoreBackground;
                else
                    internalFlags &= ~ChartInternalFlags.IgnoreBackground;
            }
        }

        /// <summary>
        /// Installs the adornment on the frame and points its Host back to this chart. Null removes
        /// the background, and it still repaints.
        /// </summary>
        internal void SetBackgroundAdornment(DravoTec.WinForms.Internal.IAdornment adornment) {
            frame.Background = adornment;
            if (adornment != null) {
                adornment.Host = this;
            }
            this.Repaint(BackgroundRepaintFlags);
        }

        /// <summary>
        /// Same as the background setter, but repaints with the Layout flag rather than
        /// BackgroundRepaintFlags.
        /// </summary>
        internal void SetBorderAdornment(DravoTec.WinForms.Internal.IAdornment adornment) {
            frame.Border = adornment;
            if (adornment != null) {
                adornment.Host = this;
            }
            this.Repaint(DravoTec.WinForms.Internal.RepaintFlags.Layout);
        }

        void SetDefaultBackground() {
            SetBackgroundAdornment(new DravoTec.WinForms.Adornments.GradientBackground(DefaultGradientType));
        }

        void SetDefaultBorder() {
            SetBorderAdornment(new DravoTec.WinForms.Adornments.ImageBorder(DefaultBorderType));
        }

        /// <summary>
        /// Expands flags in place through a fixed cascade, and the caller sees the widened set
        /// through the ref parameter. A structure change adds DataChangedFlag, which adds
        /// DataDependentFlags. Because DataDependentFlags shares bits with LayoutSourceFlags, it
        /// also adds LayoutChangedFlag. The order of the checks is what lets one step feed the
        /// next. The AttributesChanged event is raised before any expansion.
        /// </summary>
        void AddPendingUpdates(ref DravoTec.WinForms.Internal.RepaintFlags flags) {
            if ((flags & AttributesChangedFlag) != 0)
                OnAttributesChanged(EventArgs.Empty);

            if ((flags & StructureChangedFlags) != 0)
                flags |= DataChangedFlag;

            if ((flags & DataChangedFlag) != 0)
                flags |= DataDependentFlags;

            if ((flags & LayoutSourceFlags) != 0)
                flags |= LayoutChangedFlag;

            // Pending updates only accumulate here; nothing in this method clears them.
            scaleInfo.m_pendingUpdates |= flags;
        }

        /// <summary>Fills the shared list of sub-palette names once.</summary>
        void InitializePaletteNames() {
            // Checked first without the lock. Inside the lock, the static paletteNames array is
            // filled only once for all charts, and then shared with this instance through
            // subPaletteNames.
            if (subPaletteNames == null) {
                lock (typeof(Chart)) {
                    if (paletteNames == null) {
                        // Each call below passes an index array that tells where that group's
                        // sub-palettes go in the ten slots.
                        paletteNames = new string[10];
                        globalPalette.GetSubPalettes("Default", paletteNames, new int[] { 0 });
                        globalPalette.GetSubPalettes("Schemes", paletteNames, new int[] { -1, 1, 6, 8 });
                        globalPalette.GetSubPalettes("Schemes2", paletteNames, new int[] { -1, 2, 5 });
                        globalPalette.GetSubPalettes("DravoTec6", paletteNames, new int[] { -1, -1, 4, 3 });
                        globalPalette.GetSubPalettes("Schemes3", paletteNames, new[] { 7 });
                        globalPalette.GetSubPalettes("HighContrast", paletteNames, new[] { 9 });
                    }
                    subPaletteNames = paletteNames;
                }
            }
        }

        internal bool HasMultiAttributes() {
            // True only while series attributes exist and a multi mask is set. Clearing series
            // attributes in ApplyAttributeChanges zeroes the mask.
            return seriesAttributes != null && globalAttributes.MultiMask != 0;
        }

        void PrepareSeriesData() {
            // Skipped while the designer is loading or serializing the chart, so random
            // placeholder data is not generated or loaded then.
            if (IsInitializingFromDesignerOutput) return;
            if (IsSerializing) return;
            ((DravoTec.WinForms.Internal.IDataEx)dataValues).RandomIfNeeded(DravoTec.WinForms.Internal.RandomFlags.None);
            seriesAttributes.LoadFromData(chartData);
        }

        /// <summary>
        /// Indicates whether or not to apply anti-aliasing.
        /// </summary>
        /// <value><see langword="true"/> if the anti-aliasing is set, <see langword="false"/> otherwise.</value>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public bool Antialiasing {
            get {
                // Any smoothing bit other than TextSmoothing counts as antialiasing, so text-only
                // smoothing reads as false.
                return (smoothFlags & ~TextSmoothing) != NoSmoothing;
            }
            set {
                // True selects FullSmoothing. False keeps text smoothing unless the
                // NoTextSmoothing extra style is set, in which case all smoothing is turned off.
                // The getter returns false in both of those cases.
                smoothFlags = value ? FullSmoothing : (this.HasExtraStyle(ChartStyles.NoTextSmoothing) ? NoSmoothing : TextSmoothing);
                this.Repaint(AntialiasingRepaintFlags);
            }
        }

        /// <summary>
        /// Contains the <see cref="Gallery"/> of the chart.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false), RefreshProperties(RefreshProperties.All)]
        public Gallery Gallery {
            get {
                return globalAttributes.Gallery;
            }
            set {
                globalAttributes.Gallery = value;
            }
        }
        
        /// <summary>
        /// Contains the gallery type object of the chart. Assigning a <see cref="Gallery"/> value changes the <see cref="Gallery"/> property.
        /// </summary>
        [Editor("DravoTec.Designer.ExternalEditor,DravoTec.Designer, Version=7.0.2664.18405", typeof(UITypeEditor)), TypeConverter(typeof(ExpandableObjectConverter)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Browsable(false), Category("Attributes")]
        [DravoTec.WinForms.Internal.SfxDescription("Chart.GalleryAttributes")]
        public object GalleryAttributes {
            get {
                return globalAttributes.GalleryType;
            }
            set {
                // A plain Gallery value goes through the Gallery property. Any value that is
                // neither a Gallery nor an IGalleryType is ignored with no effect.
                if (typeof(Gallery).IsInstanceOfType(value)) {
                    this.Gallery = (Gallery)value;
                } else {
                    var galleryType = value as DravoTec.WinForms.Internal.IGalleryType;
                    if (galleryType != null) {
                        int index = 0;
                        // A result of 0 means the type is not built in, so it is registered with
                        // extensions, which supplies the gallery number and its index.
                        int gallery = Extensions.GetBuiltInGallery(galleryType);
                        if (gallery == 0)
                            gallery = extensions.AddGalleryType(galleryType, out index);
                        // warn of the change
                        globalAttributes.WarnOfGalleryChange = false;
                        globalAttributes.ActivateGallery((Gallery)gallery, index, galleryType, value as DravoTec.WinForms.Internal.IGalleryTypeEx, false);
                        globalAttributes.WarnOfGalleryChange = true;
                        this.SetRepaintFlags(GalleryPendingFlags);
                        this.Repaint(GalleryRepaintFlags);
                        // In design mode the placeholder data is refreshed to suit the new gallery
                        // type.
                        if (IsDesignMode) {
                            RandomData.Update();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Indicates the additional styles to apply to the chart.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public ChartStyles ExtraStyle {
            get {
                return extraStyles;
            }
            set {
                // The repaint flags are fixed before SetExtraStyles runs, and the old styles are
                // kept so the new ones can be compared against them.
                DravoTec.WinForms.Internal.RepaintFlags repaintFlags = ExtraStyleRepaintFlags;
                ChartStyles oldStyles = extraStyles;
                this.SetExtraStyles(value);
                // Only a change in the structure or scaling style bits triggers a full repaint. Any
                // other style bit just repaints.
                if ((extraStyles & StructureStyle) != (oldStyles & StructureStyle) || (extraStyles & ScalingStyle) != (oldStyles & ScalingStyle)) {
                    // Example: turning on only the ScalingStyle bit causes this full repaint
                    // first, and then the repaint with ExtraStyleRepaintFlags below.
                    this.Repaint(DravoTec.WinForms.Internal.RepaintFlags.Everything);
                }
                if (repaintFlags != 0) {
                    this.Repaint(repaintFlags);
                }
            }
        }
    }
}
