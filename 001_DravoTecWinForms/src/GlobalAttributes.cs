namespace DravoTec.WinForms
{
    using DravoTec.WinForms.Internal;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    /// <summary>
    /// The <see cref="DravoTec.WinForms.GlobalAttributes"/> class allows for attributes
    /// to be defined which have global effect. This is in contrast to setting attributes
    /// on specific series or points where the attribute only applies to that series or point
    /// explicitly. Attributes found in the <see cref="DravoTec.WinForms.GlobalAttributes"/> class
    /// are applied to a series/point if it does not utilize an attribute of the same name itself.
    /// <para/>
    /// <b>Example:</b><br/>
    /// <code>Chart.GlobalAttributes.Color = Color.Green;</code><br/>
    /// colors all series, except those series with the Red color attribute set explicitly.<br/>
    /// For example:<br/>
    /// <code>Chart.Series[0].Color = Color.Red;</code><br/>
    /// <para/>
    /// This class behaves similarly to the <see cref="DravoTec.WinForms.Series"/> class.
    /// </summary>
    public sealed class GlobalAttributes : SeriesAttributes, IDisposable, IPersistable
    {
        private AttributesBase m_attrs;
        private SeriesAttributes m_attrsTemp;
        private Chart m_chart;
        private IGalleryType[] m_arrayGallery;
        private int m_activationDepth;
        private bool m_bWarnOfGalleryChange;
        private PointLabelOrganizer m_pointLabelOrganizer;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="parent">The <see cref="Chart"/> owning this object.
        /// </param>
        internal GlobalAttributes(Chart parent)
                : base(parent, -1)
        {
            // The attributes must exist first, because AttachChart writes the axes into m_attrs.
            InitializeAttributes(parent);
            AttachChart(parent);
        }

        /// <summary>
        /// Used in the constructor to create the default attributes.
        /// </summary>
        /// <param name="ambient">Ambient</param>
        internal void InitializeAttributes(IAmbient ambient)
        {
            m_attrs = new AttributesBase();
            m_attrs.source = this;
            // This is the shared scratch object handed out by GetSeriesAttributes.
            m_attrsTemp = new SeriesAttributes(ambient, -1);

            m_attrs.markerFont = new Font("Wingdings", 8);
            m_attrs.pointLabels.borderWidth = 1;
            // The base constructor has already run, so Ambient is available to the link here.
            m_attrs.link = new Link(this, (ILinkHost)Ambient, Ambient.HasEvent);
            m_attrs.gallery = Gallery.None;
            // Design-time prompts are on until WarnOfGalleryChange turns them off.
            m_bWarnOfGalleryChange = true;
        }

        /// <summary>
        /// Used in the constructor to connect the attributes
        /// to the owning <see cref="Chart"/> and its axes.
        /// </summary>
        internal void AttachChart(Chart chart)
        {
            m_chart = chart;
            m_attrs.axisX = m_chart.AxisX;
            m_attrs.axisY = m_chart.AxisY;
            AmbientUtils.SetAmbient(m_pointLabelOrganizer, chart);
        }

        internal AttributesBase Attributes
        {
            get
            {
                return m_attrs;
            }
        }

        #region IDisposable Members
        /// <summary>
        /// Releases the resources held by this instance.
        /// </summary>
        void IDisposable.Dispose()
        {
            base.Dispose();
            // The scratch attributes own resources of their own and are disposed with this object.
            if (m_attrsTemp != null)
            {
                ((IDisposable)m_attrsTemp).Dispose();
            }

            ChartUtil.DisposeFont(ref m_attrs.pointLabels.font, false);
            ChartUtil.DisposeFont(ref m_attrs.markerFont, true);
            // Dropping the array releases the cached gallery engines.
            m_arrayGallery = null;
        }
        #endregion

        #region IPersistable Members
        /// <summary>
        /// Serializes the class or load a serialized state.
        /// </summary>
        /// <param name="saving">True if this is a saving operation</param>
        /// <param name="persister">SerializationInfo object used to hold data either when saving or loading</param>
        void IPersistable.Serialize(bool saving, IPersistBase persister)
        {
            uint flags = 0;
            IGalleryType tempGalleryType = null;
            Gallery tempGallery;

            FileContents fc = (FileContents)persister.FileContents;
            if ((fc & FileContents.ColorsAndStyles) != 0)
            {
                // When bit 2 of the persister flags is clear, the flag word and the border and
                // line objects are stored whole. When it is set, each flag and field is written as
                // a named value with its own default.
                if (((int)persister.Flags & 2) == 0)
                {
                    m_attrs.flags = (AttributesFlags)persister.Serialize(
                        null, m_attrs.flags, AttributesFlags.None);
                    if ((fc & (FileContents.SeriesAttributes | FileContents.PerPointAttributes)) != 0)
                    {
                        m_attrs.multiMask = (MultiFlag)persister.Serialize(
                            null, m_attrs.multiMask, (MultiFlag)0);
                    }
                    m_attrs.border.Serialize(saving, persister);
                    m_attrs.borderEffect = (BorderEffect)persister.Serialize(
                        null, m_attrs.borderEffect, BorderEffect.Dark);
                    m_attrs.line.Serialize(saving, persister);
                }
                else
                {
                    // The named path edits a copy of the flags. The copy is written back once,
                    // after both elements have been read or written.
                    flags = (uint)m_attrs.flags;
                    flags = ChartUtil.UpdateStyleAttribute(persister, "Horizontal", flags,
                        (uint)AttributesFlags.Horizontal, false, true);
                    flags = ChartUtil.UpdateStyleAttribute(persister, "MultipleColors", flags,
                       (uint)AttributesFlags.EachBar, false, true);

                    if (persister.OpenElement("Border"))
                    {
                        persister.Serialize("Width", ref m_attrs.border.width, (short)1);
                        persister.Serialize("Color", ref m_attrs.border.color);
                        m_attrs.border.dashStyle = (DashStyle)persister.Serialize(
                            "Style", m_attrs.border.dashStyle, DashStyle.Solid);
                        m_attrs.borderEffect = (BorderEffect)persister.Serialize(
                            "Effect", m_attrs.borderEffect, BorderEffect.Dark);
                        // Visible defaults to true here, unlike the other flags, which default to
                        // false.
                        flags = ChartUtil.UpdateStyleAttribute(persister, "Visible", flags,
                            (uint)AttributesFlags.Visible, true, false);
                        flags = ChartUtil.UpdateStyleAttribute(persister, "UseForLines", flags,
                            (uint)AttributesFlags.DrawLines, false, true);
                        flags = ChartUtil.UpdateStyleAttribute(persister, "BetweenSegments", flags,
                            (uint)AttributesFlags.DrawBetweenSegments, false, true);
                        persister.CloseElement();
                    }

                    if (persister.OpenElement("Line"))
                    {
                        persister.Serialize("Width", ref m_attrs.line.width, (short)2);
                        m_attrs.line.dashStyle = (DashStyle)persister.Serialize(
                            "Style", m_attrs.line.dashStyle, DashStyle.Solid);
                        m_attrs.line.startCap = (LineCap)persister.Serialize(
                            "StartCap", m_attrs.line.startCap, LineCap.Flat);
                        m_attrs.line.endCap = (LineCap)persister.Serialize(
                            "EndCap", m_attrs.line.endCap, LineCap.Flat);
                        persister.CloseElement();
                    }

                    m_attrs.flags = (AttributesFlags)flags;
                }

                persister.Serialize("Color", ref m_attrs.color);
                m_attrs.fillMode = (FillMode)persister.Serialize(
                    "FillMode", m_attrs.fillMode, FillMode.Solid);
            }

            if (persister.OpenElement("PointLabels"))
            {
                m_attrs.pointLabels.Serialize(saving, persister);
                persister.CloseElement();
            }

            if ((fc & FileContents.General) != 0)
            {
                // The gallery engine array is saved as objects of any class version, so cached
                // engines reload with their settings.
                m_arrayGallery = (IGalleryType[])persister.Serialize(
                    "GalleryArray", m_arrayGallery, null, ObjFlags.Object | ObjFlags.ClassNameAnyVersion);

                persister.Serialize("Volume", ref m_attrs.volume, (short)75);
                persister.Serialize("MarkerSize", ref m_attrs.markerSize, (short)3);
                m_attrs.markerShape = (MarkerShape)persister.Serialize("MarkerShape", m_attrs.markerShape, MarkerShape.Marble);
                m_attrs.barShape = (BarShape)persister.Serialize("BarShape", m_attrs.barShape, BarShape.Rectangle);
                persister.Serialize("Picture", ref m_attrs.image);
                m_attrs.link = Link.Deserialize(persister, m_attrs.link);
                m_attrs.stacked = (Stacked)persister.Serialize("Stacked", m_attrs.stacked, Stacked.No);
                persister.Serialize("MarkerStep", ref m_attrs.markerStep, (short)1);

                // The saved default is Lines, matching ShouldSerializeGallery. The constructor's
                // None is never the persisted default.
                tempGallery = (Gallery)persister.Serialize("Gallery", m_attrs.gallery, Gallery.Lines);
                m_pointLabelOrganizer = (PointLabelOrganizer)persister.Serialize("PointLabelOrganizer",
                    m_pointLabelOrganizer, "PointLabelOrganizer", ObjFlags.Simple);

                // Extension galleries keep their own gallery type object
                if ((int)tempGallery > 20)
                {
                    // Extension gallery settings are only kept on the whole-object path. The named
                    // path stores just the gallery value.
                    if (((int)persister.Flags & 2) == 0)
                    {
                        persister.Serialize("GalleryIndex", ref m_attrs.galleryIndex, 0);
                        m_attrs.galleryType = (IGalleryType)persister.Serialize(
                            "GalleryAttributes", m_attrs.galleryType, null, ObjFlags.Object);
                    }
                    tempGalleryType = m_attrs.galleryType;
                }

                // When reading, the stored gallery is reactivated with its engine (a built-in
                // gallery's as choosing it gives) so the active type and its ambient match what was
                // read. The raised depth keeps SetAttribute from prompting during this.
                if (!saving)
                {
                    m_activationDepth++;
                    if ((int)tempGallery <= 20) ResolveGalleryType(tempGallery, out tempGalleryType, out _);
                    ActivateGallery(tempGallery, (int)tempGallery, tempGalleryType, tempGalleryType as IGalleryTypeEx, true);
                    AmbientUtils.SetAmbient(m_attrs.galleryType, Ambient);
                    m_activationDepth--;

                    IGalleryType[] darray = m_arrayGallery;
                    for (int galleryIndex = 0; galleryIndex < darray.Length; galleryIndex++)
                    {
                        IGalleryType pGalleryType = darray[galleryIndex];
                        // The active type already received the ambient above, so it is skipped
                        // here.
                        if (pGalleryType != m_attrs.galleryType)
                        {
                            AmbientUtils.SetAmbient(pGalleryType, Ambient);
                        }
                    }
                }
            }
        }
        #endregion

        internal MultiFlag MultiMask
        {
            get
            {
                return m_attrs.multiMask;
            }
            set
            {
                m_attrs.multiMask = value;
            }
        }

        /// <summary>
        /// This method is used to retrieve <see cref="GlobalAttributes"/> values.
        /// See also <see cref="AttributeCode"/>.
        /// </summary>
        /// <param name="attributeCode">AttributeCode to lookup.</param>
        /// <param name="fallback">True to resolve the value through the default lookup.</param>
        protected internal override object GetAttribute(AttributeCode attributeCode, bool fallback)
        {
            if (fallback)
            {
                // With fallback set, the value is resolved through the base lookup for global
                // scope. Without it, only the value stored here is returned.
                return base.GetAttribute(attributeCode, -1, -1, this);
            }
            return m_attrs.GetAttribute(attributeCode);
        }

        /// <summary>
        /// This method is used to set <see cref="DravoTec.WinForms.GlobalAttributes"/> values.
        /// See also <see cref="AttributeCode"/>.
        /// <para/>
        /// <b>Example:</b>
        /// <code>GlobalAttributes.SetAttribute(AttributeCode.Color, Color.Red);</code>
        /// </summary>
        /// <param name="attributeCode">AttributeCode to set</param>
        /// <param name="attributeValue">Value to set to</param>
        protected internal override bool SetAttribute(AttributeCode attributeCode, object attributeValue)
        {
            // A non-zero activation depth means the change comes from an internal gallery
            // activation. While the chart is loading designer output, it is not a user edit
            // either. In both cases the prompt and the mask reset are skipped.
            if ((m_activationDepth == 0) && !m_chart.IsInitializingFromDesignerOutput)
            {
                // The user is only asked in design mode, and only when at least one series sets
                // this attribute itself. Answering No leaves the value unchanged and returns
                // false.
                if (Ambient.DesignMode && m_bWarnOfGalleryChange &&
                    HasMultiFlag(AttributesBase.AttributeCodeToMultiFlag(attributeCode)))
                {
                    string sMsg = string.Format(Ambient.Culture, Ambient.GetStringFromTable("ChangeGlobalProp"), attributeCode);
                    string sTitle = Ambient.GetStringFromTable("Warning");
                    if (MessageBox.Show(sMsg, sTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                        MessageBoxDefaultButton.Button1, m_chart.GetMessageBoxOptions()) != DialogResult.Yes)
                    {
                        return false;
                    }
                }
                if (m_chart.OnAttributeChange(attributeCode))
                {
                    // With the mask cleared, HasMultiFlag is false for every flag. Later changes
                    // are not prompted, and ComputeHorizontal no longer treats the gallery as set
                    // per series.
                    MultiMask = 0;
                }
            }
            m_attrs.SetAttribute(attributeCode, attributeValue);
            return true;
        }

        /// <summary>
        /// The purpose of this function is to start up a <see cref="DravoTec.WinForms.GlobalAttributes"/>.
        /// Gallery and set the property flags and property count.
        /// </summary>
        internal void ActivateGallery(Gallery gallery, int galleryIndex, IGalleryType galleryType, IGalleryTypeEx galleryTypeEx, bool force)
        {
            // Unless forced, the current exclusive gallery type is deactivated before the switch.
            // The new one is activated after the attributes have been updated.
            if (!force && (GalleryTypeEx != null))
            {
                GalleryTypeEx.Activate(GalleryIndex, false, -1, m_chart);
            }
            SetGallery(gallery, galleryIndex, galleryType, galleryTypeEx);
            // This copies the resolved gallery state into m_attrs so that reads through
            // GetAttribute see the active gallery.
            SetActiveGallery();
            if (!force && (GalleryTypeEx != null))
            {
                GalleryTypeEx.Activate(galleryIndex, true, -1, m_chart);
            }
        }

        /// <summary>
        /// The purpose of this function is to register a <see cref="DravoTec.WinForms.GlobalAttributes"/>.
        /// Gallery, array of these galleries is created for file I/O
        /// </summary>
        internal void StoreGalleryType(Gallery gallery, IGalleryType galleryType, bool activate)
        {
            if (m_arrayGallery == null)
            {
                m_arrayGallery = new IGalleryType[20];
            }

            // Remember all the GalleryProperties per Series
            AmbientUtils.SetAmbient(galleryType, Ambient);
            // The gallery values 1 to 20 map to slots 0 to 19. Galleries above 20 belong to
            // extensions and are never stored here.
            m_arrayGallery[(int)gallery - 1] = galleryType;

            if (activate)
            {
                SetGallery(gallery, (int)gallery, galleryType, galleryType as IGalleryTypeEx);
                SetActiveGallery();
            }
        }

        /// <summary>
        /// Copy the values of the member variables <b>GalleryIndex</b> <b>GalleryType</b> and <b>TypeProp</b>
        /// into the attributes of the <see cref="DravoTec.WinForms.GlobalAttributes"/>.
        /// </summary>
        private void SetActiveGallery()
        {
            m_attrs.galleryType = GalleryType;
            m_attrs.galleryTypeEx = GalleryTypeEx;
            m_attrs.galleryIndex = GalleryIndex;
            m_attrs.typeProp = TypeProp;
        }

        internal void ResolveGalleryType(Gallery gallery, out IGalleryType galleryType, out IGalleryTypeEx galleryTypeEx)
        {
            galleryTypeEx = null;
            // Asking for the active gallery returns the active engine. No new one is created.
            if ((gallery == m_attrs.gallery) && (GalleryType != null))
            {
                galleryType = GalleryType;
                galleryTypeEx = GalleryTypeEx;
                return;
            }

            // Look up registered type in m_arrayGallery
            if (m_arrayGallery != null)
            {
                galleryType = GetGalleryType(gallery);
                if (galleryType != null)
                {
                    galleryTypeEx = galleryType as IGalleryTypeEx;
                    return;
                }
            }

            switch (gallery)
            {
                case Gallery.Lines:
                case Gallery.Step:
                    galleryType = new Galleries.Line();
                    break;
                case Gallery.Area:
                    galleryType = new Galleries.Area();
                    break;
                case Gallery.Scatter:
                    galleryType = new Galleries.Scatter();
                    break;
                case Gallery.Pie:
                case Gallery.Doughnut:
                    galleryType = new Galleries.Pie();
                    break;
                case Gallery.Curve:
                case Gallery.CurveArea:
                    galleryType = new Galleries.Curve();
                    break;
                case Gallery.Pareto:
                    galleryType = new Galleries.Pareto();
                    break;
                case Gallery.HighLowClose:
                case Gallery.OpenHighLowClose:
                case Gallery.Candlestick:
                    galleryType = new Galleries.HighLow();
                    break;
                case Gallery.Surface:
                case Gallery.Contour:
                    galleryType = new Galleries.Surface();
                    break;
                case Gallery.Radar:
                    galleryType = new Galleries.Radar();
                    break;
                case Gallery.Bubble:
                    galleryType = new Galleries.Bubble();
                    break;
                case Gallery.Pyramid:
                    galleryType = new Galleries.Pyramid();
                    break;
                case Gallery.Bar:
                case Gallery.Cube:
                case Gallery.Gantt:
                // Any gallery not listed, and Bar, Cube and Gantt, are drawn by the bar engine.
                default:
                    galleryType = new Galleries.Bar();
                    break;
            }

            // The new engine is cached for this gallery but not activated.
            StoreGalleryType(gallery, galleryType, false);
            galleryTypeEx = galleryType as IGalleryTypeEx;
        }

        /// <summary>
        /// Activate everything for a new gallery type.
        /// </summary>
        /// <param name="attrs">The <see cref="DravoTec.WinForms.SeriesAttributes"/> that is requesting changes.</param>
        /// <param name="gallery">The new gallery type.</param>
        /// <param name="multiSeries">True to change the whole group of series used by a multi-series gallery.</param>
        internal bool RefreshGallerySeries(SeriesAttributes attrs, Gallery gallery, bool multiSeries)
        {
            IGalleryType newGalleryType = null;
            IGalleryTypeEx newGalleryTypeEx;
            int galleryIndex;

            if (m_chart.IsInitializingFromDesignerOutput)
            {
                // Designer output sets each series explicitly, so a group change is turned into a
                // single-series change.
                multiSeries = false;
            }

            // Extension galleries supply their own engine and map the gallery value to a local
            // index.
            if ((int)gallery > 20)
            {
                newGalleryType = m_chart.Extensions.GetGalleryType((int)gallery, out galleryIndex);
            }
            else
            {
                galleryIndex = (int)gallery;
            }

            int totalSeries = 1;
            if (newGalleryType != null)
            {
                newGalleryTypeEx = newGalleryType as IGalleryTypeEx;
            }
            else
            {
                ResolveGalleryType(gallery, out newGalleryType, out newGalleryTypeEx);
            }

            int numSeries = newGalleryType.GetNumSeries((int)gallery);
            GalleryProp newProp = newGalleryType.GetProperties((int)gallery);
            int series = attrs.Series;

            if (multiSeries)
            {
                if ((newGalleryTypeEx != null) && !newGalleryTypeEx.CanActivate((int)attrs.Gallery, series))
                {
                    return false;
                }

                // Series -1 means the change is global. It then counts the raw data's series
                // instead of the displayed data's.
                if (series != -1)
                {
                    totalSeries = ((IDualData)m_chart).Data.Series;
                }
                else
                {
                    totalSeries = ((IDualData)m_chart).RawData.Series;
                }

                // A gallery needing more series than exist cannot be applied.
                if (numSeries > totalSeries)
                {
                    return false;
                }
                // A global change has to split the series evenly into groups. For example, 6
                // series with a 3-series gallery gives two groups, but 6 series with a 4-series
                // gallery leaves 2 over and is rejected.
                if ((series == -1) && (totalSeries % numSeries != 0))
                {
                    return false;
                }

                // The change falls back to all series when the gallery cannot mix with others. It
                // also falls back when one group would cover every series with no exclusive type
                // active, or when the change switches between polar and non-polar.
                if (((newProp & GalleryProp.NoMulti) != 0) ||
                    ((numSeries == totalSeries) && (GalleryTypeEx == null)) ||
                    ((newProp & GalleryProp.Polar) != (TypeProp & GalleryProp.Polar)))
                {
                    series = -1;
                }
            }

            Gallery oldGallery = attrs.Gallery;
            IGalleryType oldGalleryType = attrs.GalleryType;
            GalleryProp oldProp = oldGalleryType.GetProperties((int)oldGallery);
            RepaintFlags repaintFlags = RepaintFlags.UpdateChart | RepaintFlags.Everything | RepaintFlags.BkInformation |
                RepaintFlags.RedrawControls | RepaintFlags.DisplayMode | RepaintFlags.UpdateGallery | RepaintFlags.UpdateSeries;

            // A global change clears multiSeries. Later code then skips the group conversion and
            // adds NotForEach to the repaint.
            if (series == -1)
            {
                // The change applies to all series
                multiSeries = false;
                // Moving to or from polar or axis-less galleries needs the axes, grids and X scale
                // rebuilt.
                if ((oldProp & (GalleryProp.Polar | GalleryProp.NoAxes)) != (newProp & (GalleryProp.Polar | GalleryProp.NoAxes)))
                {
                    repaintFlags |= RepaintFlags.ClearAreaX | RepaintFlags.ClearAreaY | RepaintFlags.ClearGrids |
                        RepaintFlags.ClearAreas | RepaintFlags.UpdateScaleX;
                }
                ActivateGallery(gallery, galleryIndex, newGalleryType, newGalleryTypeEx, false);
            }

            if (multiSeries)
            {
                int oldNumSeries = oldGalleryType.GetNumSeries((int)oldGallery);
                int firstSeries = series;
                int i = 1;
                // This walks back from the chosen series to the first series of its old
                // multi-series group. It stops after oldNumSeries - 1 steps, at series 0, or at
                // the first series whose gallery differs.
                while ((i < oldNumSeries) && (i <= series) && (m_chart.GetSeriesAttributes(series - i).Gallery == oldGallery))
                {
                    firstSeries--;
                    i++;
                }

                // The converted group must fit inside the existing series, counted from the
                // group's first series.
                if (firstSeries + numSeries > totalSeries)
                {
                    return false;
                }

                if (numSeries <= oldNumSeries)
                {
                    // Shrinking the group keeps as many whole new groups as fit in the old one.
                    // For example, an old group of 5 and a new gallery of 2 gives 5 - 5 % 2 = 4
                    // series converted. The loop below returns the fifth series to lines.
                    numSeries = oldNumSeries - oldNumSeries % numSeries;
                }
                else
                {
                    // Growing the group needs every series it will take over to still use the old
                    // gallery. Otherwise neighbouring groups would be split.
                    int checkSeries = firstSeries;
                    for (i = 0; i < numSeries; i++)
                    {
                        if (m_chart.GetSeriesAttributes(checkSeries).Gallery != oldGallery)
                        {
                            // One series in the range uses another gallery, so the group cannot
                            // grow.
                            return false;
                        }
                        checkSeries++;
                    }
                }

                int currentSeries = firstSeries;
                for (i = 0; i < numSeries; i++)
                {
                    m_chart.GetSeriesAttributes(currentSeries).SetGallery(gallery, galleryIndex, newGalleryType, newGalleryTypeEx);
                    currentSeries++;
                }

                // Series left over from the old group return to lines
                for (; i < oldNumSeries; i++)
                {
                    // Series left over from the old group go back to lines, using gallery index 1.
                    m_chart.GetSeriesAttributes(currentSeries).SetGallery(Gallery.Lines, 1, null, null);
                    currentSeries++;
                }
            }
            else if (series != -1)
            {
                // A single-series change touches only the requesting series.
                attrs.SetGallery(gallery, galleryIndex, newGalleryType, newGalleryTypeEx);
            }

            // A group change that moves away from an XY global gallery while X values exist
            // reactivates the global gallery. The raised depth keeps this from prompting.
            if (multiSeries && m_chart.Data.X.HasData &&
                ((newProp & GalleryProp.XY) == 0) && ((TypeProp & GalleryProp.XY) != 0))
            {
                m_activationDepth++;
                ActivateGallery(gallery, galleryIndex, newGalleryType, newGalleryTypeEx, false);
                m_activationDepth--;
            }

            // Orientation can change with the gallery's AlwaysHorz property. A change forces a
            // gallery update.
            bool bHorz = Ambient.ScaleInfo.m_bHorizontal;
            Ambient.ScaleInfo.m_bHorizontal = ComputeHorizontal();
            if (bHorz != Ambient.ScaleInfo.m_bHorizontal)
            {
                repaintFlags |= RepaintFlags.UpdateGallery;
            }

            if (!multiSeries)
            {
                // NotForEach marks a repaint that is not done per series.
                repaintFlags |= RepaintFlags.NotForEach;
            }

            // Under stacking, a global switch between stackable and non-stackable galleries
            // changes the Y range.
            if ((series == -1) && (m_attrs.stacked != Stacked.No) &&
                ((oldProp & GalleryProp.Stackable) != (GalleryType.GetProperties((int)gallery) & GalleryProp.Stackable)))
            {
                repaintFlags |= RepaintFlags.UpdateScaleY;
            }

            // The repaint flags are gathered first so the chart repaints once, then the legend
            // reloads for the new gallery.
            Ambient.Repaint(repaintFlags);
            Ambient.ReloadLegendBox();
            return true;
        }

        /// <summary>
        /// The same slot rule as in StoreGalleryType applies.
        /// </summary>
        internal IGalleryType GetGalleryType(Gallery gallery)
        {
            return m_arrayGallery[(int)gallery - 1];
        }

        /// <summary>
        /// <em>INTERNAL PROPERTY:</em> Determines if the <see cref="Chart"/> should be horizontal or vertical
        /// </summary>
        internal bool ComputeHorizontal()
        {
            if (m_attrs.IsFlag(AttributesFlags.Horizontal))
            {
                return true;
            }
            // An AlwaysHorz gallery is horizontal unless some series sets its own gallery.
            if ((m_attrs.typeProp & GalleryProp.AlwaysHorz) == 0)
            {
                return false;
            }
            return !HasMultiFlag(MultiFlag.Gallery);
        }

        internal bool HasMultiFlag(MultiFlag flag)
        {
            return (MultiMask & flag) != 0;
        }

        internal SeriesAttributes GetSeriesAttributes(int series)
        {
            // This returns one shared object and overwrites its Series on every call. A caller
            // must not keep it across calls.
            m_attrsTemp.Series = series;
            return m_attrsTemp;
        }

        /// <summary>
        /// Activates or deactivates the exclusive gallery type, if there is one.
        /// </summary>
        /// <param name="activate">True to activate, false to deactivate</param>
        internal void ActivateGalleryType(bool activate)
        {
            // Only exclusive gallery types take part in activation. Other types need nothing here.
            if (GalleryTypeEx != null)
            {
                GalleryTypeEx.Activate(GalleryIndex, activate, -1, m_chart);
            }
        }

        /// <summary>
        /// If True, Gallery swap will display a warning message.
        /// </summary>
        internal bool WarnOfGalleryChange
        {
            get
            {
                return m_bWarnOfGalleryChange;
            }
            set
            {
                m_bWarnOfGalleryChange = value;
            }
        }

        /// <summary>
        /// Returns the name of the <see cref="DravoTec.WinForms.GlobalAttributes"/> class.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return "Global Attributes";
        }

        #region User-Interface Properties

        #region Settable in the Code Window

        /// <summary>
        /// This property is used to get or set if all series are to be drawn horizontally.
        /// A series is considered to be Horizontal if the Y axis is horizontally
        /// depicted leaving the X series drawn vertically.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public bool Horizontal
        {
            get
            {
                return m_attrs.IsFlag(AttributesFlags.Horizontal);
            }
            set
            {
                // The repaint happens only on a real change, because it clears axes and grids.
                if (Horizontal != value)
                {
                    m_attrs.SetFlag(AttributesFlags.Horizontal, value);
                    Ambient.ScaleInfo.m_bHorizontal = ComputeHorizontal();
                    base.NotifyChanged(RepaintFlags.ClearAreaX | RepaintFlags.ClearAreaY | RepaintFlags.ClearGrids | RepaintFlags.ClearAreas |
                        RepaintFlags.UpdateChart | RepaintFlags.Everything | RepaintFlags.BkInformation | RepaintFlags.RedrawControls |
                        RepaintFlags.DisplayMode | RepaintFlags.UpdateGallery | RepaintFlags.UpdateSeries);
                }
            }
        }

        /// <summary>
        /// This property is used to get or set if all series are to be stacked.
        /// </summary>
        [SfxDescription("GlobalAttributes.Stacked")]
        [NotifyParentProperty(true)]
        [DefaultValue(Stacked.No)]
        public Stacked Stacked
        {
            get
            {
                return m_attrs.stacked;
            }
            set
            {
                // An unchanged value skips SetAttribute, so the user is never prompted for a
                // no-op.
                if (m_attrs.stacked != value)
                {
                    SetAttribute(AttributeCode.Stacked, value);
                    base.NotifyChanged(RepaintFlags.Everything | RepaintFlags.UpdateScaleY);
                }
            }
        }

        /// <summary>
        /// This property is used to get or set a <see cref="DravoTec.WinForms.Gallery"/> of all series.
        /// </summary>
        [SfxDescription("GlobalAttributes.Gallery")]
        [NotifyParentProperty(true)]
        [RefreshProperties(RefreshProperties.All)]
        public Gallery Gallery
        {
            get
            {
                return m_attrs.gallery;
            }
            set
            {
                Gallery galleryOld = m_attrs.gallery;
                // If SetAttribute returns false, the user declined in the designer and nothing
                // changes.
                if (SetAttribute(AttributeCode.Gallery, value))
                {
                    // SetAttribute has already written the new gallery. Putting the old value back
                    // lets RefreshGallerySeries read the previous gallery as the one being
                    // replaced, and lets it decide the switch itself.
                    m_attrs.gallery = galleryOld;
                    // This is a global change, so RefreshGallerySeries applies it to all series.
                    RefreshGallerySeries((SeriesAttributes)this, value, false);
                    if (Ambient.DesignMode)
                    {
                        // Design-time sample data is regenerated to suit the new gallery.
                        m_chart.RandomData.Update();
                    }
                }
            }
        }

        /// <summary>
        /// This property is used to get or set if each point is drawn using a different color.
        /// It is useful to visually distinguish points from each other.
        /// </summary>
        [NotifyParentProperty(true)]
        [DefaultValue(false)]
        [SfxDescription("GlobalAttributes.MultipleColors")]
        public bool MultipleColors
        {
            get
            {
                return m_attrs.IsFlag(AttributesFlags.EachBar);
            }
            set
            {
                // There is no equality check here, so every assignment reloads the legend and
                // repaints.
                m_attrs.SetFlag(AttributesFlags.EachBar, value);
                Ambient.ReloadLegendBox();
                base.NotifyChanged(RepaintFlags.UpdateChart | RepaintFlags.Everything | RepaintFlags.UpdateColors |
                    RepaintFlags.UpdateLegend | RepaintFlags.UpdateScaleX);
            }
        }

        /// <summary>
        /// This property is used to get or set <see cref="DravoTec.WinForms.PointLabelOrganizer"/> values.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        [Browsable(false)]
        public PointLabelOrganizer PointLabelOrganizer
        {
            get
            {
                // The organizer is created on first access and connected to the chart then.
                // Serialize may also replace it with a loaded instance.
                if (m_pointLabelOrganizer == null)
                {
                    m_pointLabelOrganizer = new PointLabelOrganizer();
                    AmbientUtils.SetAmbient(m_pointLabelOrganizer, m_chart);
                }
                return m_pointLabelOrganizer;
            }
        }

        #endregion Settable in the Code Window

        #region Unsettable in the Code Window (hidden because not related)

        /// <summary>
        /// This property is used to get or set the text of this series.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [EditorBrowsable(EditorBrowsableState.Never)]
        [Browsable(false)]
        public string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                base.Text = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a color to draw this chart.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Color Color
        {
            get
            {
                return base.Color;
            }
            set
            {
                base.Color = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a color to draw decorated portions of charts. 
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Color AlternateColor
        {
            get
            {
                return base.AlternateColor;
            }
            set
            {
                base.AlternateColor = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a pattern to draw decorated portions of charts.
        /// 
        /// <para>Note: You can determine the number of hatch styles available by checking the
        /// enum <see cref="System.Drawing.Drawing2D.HatchStyle"/>. Also see
        /// <see cref="System.Drawing.Brush"/> for more information.</para>
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public HatchStyle Pattern
        {
            get
            {
                return base.Pattern;
            }
            set
            {
                base.Pattern = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a <see cref="DravoTec.WinForms.AxisX"/> over which this <see cref="DravoTec.WinForms.Series"/> is displayed.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public AxisX AxisX
        {
            get
            {
                return base.AxisX;
            }
            set
            {
                base.AxisX = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a <see cref="DravoTec.WinForms.AxisY"/> over which this <see cref="DravoTec.WinForms.Series"/> is displayed.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public AxisY AxisY
        {
            get
            {
                return base.AxisY;
            }
            set
            {
                base.AxisY = value;
            }
        }

        /// <summary>
        /// This property is used to get or set a <see cref="DravoTec.WinForms.Pane"/> over which this <see cref="DravoTec.WinForms.Series"/> is displayed.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public Pane Pane
        {
            get
            {
                return base.Pane;
            }
            set
            {
                base.Pane = value;
            }
        }

        /// <summary>
        /// This property is used to get or set the visibility flag.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
            }
        }
        #endregion Unsettable in the Code Window (hidden because not related)

        #endregion

        #region Methods to insure proper Serialization

        /// <summary>
        /// Get the indicator for if the Gallery is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeGallery()
        {
            Gallery gallery = m_attrs.gallery;
            // Lines is the default. Extension galleries above 20 are never written by the
            // designer.
            return gallery != Gallery.Lines && !((int)gallery > 20);
        }

        /// <summary>
        /// Get the indicator for if the MarkerStep is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeMarkerStep()
        {
            // Each ShouldSerialize method compares against the same default Serialize uses, so
            // defaults are not written by the designer.
            return m_attrs.markerStep != 1;
        }

        /// <summary>
        /// Get the indicator for if the BarShape is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeBarShape()
        {
            return m_attrs.barShape != BarShape.Rectangle;
        }

        /// <summary>
        /// Get the indicator for if the MarkerShape is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeMarkerShape()
        {
            return m_attrs.markerShape != MarkerShape.Marble;
        }

        /// <summary>
        /// Get the indicator for if the MarkerSize is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeMarkerSize()
        {
            return m_attrs.markerSize != 3;
        }

        /// <summary>
        /// Get the indicator for if the Pattern is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializePattern()
        {
            // A pattern of -1 counts as unset.
            return m_attrs.pattern != (HatchStyle)(-1);
        }

        /// <summary>
        /// Get the indicator for if the FillMode is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeFillMode()
        {
            return m_attrs.fillMode != FillMode.Solid;
        }

        /// <summary>
        /// Returns whether the current value of the Volume property needs to be persisted.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeVolume()
        {
            return m_attrs.volume != 75;
        }

        /// <summary>
        /// Get the indicator for if the AlternateColor is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeAlternateColor()
        {
            return m_attrs.alternateColor.IsEmpty == false;
        }

        /// <summary>
        /// Get the indicator for if the Color is to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public override bool ShouldSerializeColor()
        {
            return m_attrs.color.IsEmpty == false;
        }
        #endregion
    }
}
