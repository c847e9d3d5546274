/*
 * Represents a hit on one chart series or one data point. It resolves that target's display
 * attributes, serves its context-menu commands, lets the user drag the point to a new data value,
 * and picks a highlight resolver for it. The constructor gathers up to three attribute sources in
 * priority order. GetAttributeValue and SetAttributeValue both walk those sources before falling
 * back to the chart-wide settings. Dragging needs SetTrackState first; MouseTrack then decides
 * whether a drag may start, and BeginMouseTrack, MouseTracking and EndMouseTrack run in that
 * order.
 */
using System;
using System.Drawing;
using System.Globalization;
using DravoTec.WinForms.Internal;

namespace DravoTec.WinForms
{
    internal sealed class PointHitElement : Internal.Highlight.IHighlightObject, Internal.IUIObjectTrack
    {
        private Chart chart;
        private Internal.IAmbient ambient;
        /// <summary>
        /// Attribute sources in lookup order, with unfilled slots left null; the array stays null
        /// when the chart has neither a Points nor a Series collection.
        /// </summary>
        private PointAttributes[] attributes;
        /// <summary>
        /// Series and point indices of the hit, where -1 means none; the constructor skips the
        /// matching attribute sources for -1.
        /// </summary>
        private int series;
        private int point;
        private HitType hitType;
        /// <summary>
        /// Passed unchanged to the SeriesPointResolver built in IsHighlight.
        /// </summary>
        private bool highlightFlag;
        /// <summary>
        /// Set only through SetTrackState; its Axis bit gates dragging, and its Connected and
        /// Marker bits shape the invalidation after a drag step.
        /// </summary>
        private Internal.GalleryProp galleryProp;
        private int markerSize;
        /// <summary>
        /// Stays Rectangle.Empty until SetTrackState runs and is reset by EndMouseTrack, so
        /// MouseTrack answers false outside a prepared drag.
        /// </summary>
        private Rectangle trackBounds;
        /// <summary>
        /// Gap in data units between where the user grabbed and the point's stored value, kept so
        /// the point does not jump to the cursor on the first move.
        /// </summary>
        private double offsetY;
        private double offsetX;

        public PointHitElement(Chart chart, int series, int point, bool isPoint, bool highlightFlag)
        {
            // The chart is also the ambient, so ambient and chart are one object seen through two
            // types.
            ambient = chart;
            this.chart = chart;

            SeriesAttributesCollection seriesAttrsRO = chart.Series;
            PointAttributesCollection pointAttrsRO = chart.Points;

            this.series = series;
            this.point = point;

            hitType = isPoint ? HitType.Points : HitType.Series;
            this.highlightFlag = highlightFlag;

            // Sources are filled from most to least specific: this series' point, the point across
            // all series (-1), then the series itself. For series 2 and point 5 this gives
            // [Points(2,5), Points(-1,5), Series[2]]; with point -1 only Series[2] is stored, in
            // slot 0.
            if (pointAttrsRO != null || seriesAttrsRO != null)
            {
                int contextCount = 0;
                attributes = new PointAttributes[3];

                if (pointAttrsRO != null && point != -1)
                {
                    if (series != -1)
                    {
                        attributes[contextCount++] = pointAttrsRO.GetOrCreate(series, point);
                    }

                    attributes[contextCount++] = pointAttrsRO.GetOrCreate(-1, point);
                }

                if (seriesAttrsRO != null)
                {
                    if (series != -1)
                    {
                        attributes[contextCount++] = seriesAttrsRO.TryGetItem(series);
                    }
                }
            }
        }

        private void Repaint(Internal.RepaintFlags flags)
        {
            if (chart != null)
            {
                chart.Repaint(flags);
            }
        }

        /// <summary>
        /// The first source whose GetAttribute(code, false) is non-null wins. If none has a value,
        /// the value comes from the chart's AllSeries with the full series, point and this element
        /// as context.
        /// </summary>
        public object GetAttributeValue(Internal.AttributeCode code)
        {
            object result = null;
            if (attributes != null)
            {
                foreach (PointAttributes attributesRO in attributes)
                {
                    if (attributesRO == null)
                    {
                        continue;
                    }
                    result = attributesRO.GetAttribute(code, false);
                    if (result == null)
                    {
                        continue;
                    }
                    return result;
                }
            }
            return ((PointAttributes)chart.AllSeries).GetAttribute(code, series, point, this);
        }

        /// <summary>
        /// Writes into the first source that already holds a value for the code, then repaints
        /// attributes and invalidates.
        /// </summary>
        private void SetAttributeValue(Internal.AttributeCode code, object value)
        {
            if (attributes != null)
            {
                foreach (PointAttributes attributesRO in attributes)
                {
                    if (attributesRO == null)
                    {
                        continue;
                    }
                    object attribute = attributesRO.GetAttribute(code, false);
                    if (attribute == null)
                    {
                        continue;
                    }
                    attributesRO.SetAttribute(code, value);
                    Repaint(RepaintFlags.Attributes | RepaintFlags.Invalidate);
                    return;
                }
            }

            // Fallback when no source defines the code: Color goes to the point when AllSeries is
            // visible and to the series otherwise, and every other code goes to the series. This
            // path does not call Repaint here.
            if (code != Internal.AttributeCode.Color)
            {
                chart.Series[series].SetAttribute(code, value);
            }
            else if (chart.AllSeries.Visible)
            {
                chart.Points[point].Color = (Color)value;
            }
            else
            {
                chart.Series[series].Color = (Color)value;
            }
        }

        HitType DravoTec.WinForms.Internal.IHitTestElement.HitType
        {
            get { return this.hitType; }
        }

        object DravoTec.WinForms.Internal.IHitTestElement.ContextData
        {
            // A new index object is created on each read; IsHighlight casts its context data back
            // to this type.
            get { return new Internal.SeriesPointIndex(series, point); }
        }

        int DravoTec.WinForms.Internal.IUIObject.GetCommandMenu()
        {
            // Enables the gallery command only when series gallery changes are allowed, and checks
            // the point-labels command from the resolved visibility attribute before returning
            // menu id 33.
            ambient.GetCommand(CommandId.Gallery).Enabled = (ambient.ScaleInfo.IsChangeAllowed(AllowChanges.SeriesGallery));
            ambient.GetCommand(CommandId.PointLabels).Checked = (bool)GetAttributeValue(Internal.AttributeCode.PointLabels_Visible);
            return 33;
        }

        void DravoTec.WinForms.Internal.IUIObject.OnCommandEvent(object sender, Internal.CommandsEventArgs args, ref bool closeMenu)
        {
            CommandId command = (CommandId)args.nID;
            // IDs above 29469 go through the first switch; anything it does not match sets
            // bContinue so the command is passed on rather than consumed.
            if (args.nID > 29469)
            {
                switch (command)
                {
                    case CommandId.Line:
                        {
                            // The gallery sent to the chart is nID2 offset by 29481.
                            chart.SetSeriesGallery(series, 29481 + args.nID2);
                            return;
                        }
                    case CommandId.BringSeriesToFront:
                        {
                            chart.Series[series].BringToFront();
                            return;
                        }
                    case CommandId.SendSeriesToBack:
                        {
                            chart.Series[series].SendToBack();
                            return;
                        }
                    default:
                        {
                            args.bContinue = true;
                            return;
                        }
                }
            }

            switch (command)
            {
                case CommandId.Options:
                    {
                        // Keeps the menu open while the properties dialog is shown.
                        closeMenu = false;
                        ambient.ShowPropertiesDialog(this, 1);
                        return;
                    }
                case CommandId.Font:
                    {
                        Font font = (Font)GetAttributeValue(Internal.AttributeCode.PointLabels_Font);
                        Font newFont = ChartUtil.EditFont(font, ref closeMenu);
                        // A reference comparison, so the attribute is written and repainted only
                        // when EditFont hands back a different Font instance.
                        if (newFont != font)
                        {
                            SetAttributeValue(Internal.AttributeCode.PointLabels_Font, newFont);
                        }
                        return;
                    }
                case CommandId.PointLabels:
                    {
                        // Toggles label visibility by reading the resolved value and writing its
                        // negation.
                        SetAttributeValue(Internal.AttributeCode.PointLabels_Visible, !(bool)GetAttributeValue(Internal.AttributeCode.PointLabels_Visible));
                        return;
                    }
                case CommandId.Gallery:
                    {
                        // Only the Click notification changes the gallery; other notifications for
                        // this command are consumed without effect.
                        if (args.nNotify == Internal.CommandEventNotify.Click)
                        {
                            chart.SetSeriesGallery(series, args.nID2);
                        }
                        return;
                    }
                case CommandId.Color:
                    {
                        Color from = (Color)GetAttributeValue(Internal.AttributeCode.Color);
                        // Keeps the current alpha and takes RGB from palette entry nID2. For
                        // example, a colour with alpha 128 and a red palette entry gives
                        // half-transparent red.
                        SetAttributeValue(Internal.AttributeCode.Color, Color.FromArgb(from.A, ambient.GetPaletteColor(args.nID2)));
                        return;
                    }
                case CommandId.TextColor:
                    {
                        Color from = (Color)GetAttributeValue(Internal.AttributeCode.PointLabels_TextColor);
                        SetAttributeValue(Internal.AttributeCode.PointLabels_TextColor, Color.FromArgb(from.A, ambient.GetPaletteColor(args.nID2)));
                        return;
                    }
                default:
                    {
                        args.bContinue = true;
                        return;
                    }
            }
        }

        object DravoTec.WinForms.Internal.IUIObject.GetValue(UIValue value)
        {
            switch (value)
            {
                case UIValue.Series:
                    return series;
                case UIValue.Point:
                    return point;
                case UIValue.PointFirstColor:
                    return (Color)GetAttributeValue(Internal.AttributeCode.Color);
                case UIValue.Link:
                    return (Link)GetAttributeValue(Internal.AttributeCode.Link);
                default:
                    return null;
            }
        }

        string DravoTec.WinForms.Internal.IUIObject.GetString(UIString kind)
        {
            switch (kind)
            {
                case UIString.Title:
                    {
                        // A title is produced only when both the series and point indices are
                        // non-negative.
                        if (series < 0)
                        {
                            return null;
                        }
                        if (this.point >= 0)
                        {
                            return chart.GetInfoString(chart.ToolTipFormat, this.hitType, series, this.point, GetInfoStringFlag.Title);
                        }
                        return null;
                    }
                case UIString.Hint:
                    {
                        // Formats as P, series, point; for series 1 and point 4 the hint is
                        // "P,1,4".
                        return string.Format(CultureInfo.InvariantCulture, "{0},{1},{2}", 'P', series, point);
                    }
                default:
                    {
                        return null;
                    }
            }
        }

        /// <summary>
        /// Must be called before a drag, since MouseTrack hit-tests against these bounds and
        /// MouseTracking uses the gallery properties and marker size.
        /// </summary>
        public void SetTrackState(Rectangle bounds, Internal.GalleryProp prop, int size)
        {
            this.trackBounds = bounds;
            this.galleryProp = prop;
            this.markerSize = size;
        }

        bool DravoTec.WinForms.Internal.IUIObject.MouseTrack(int x, int y)
        {
            ScaleInfoBase scaleInfoRO = ambient.ScaleInfo;
            // Dragging is refused when m_dataRaw and m_data compare unequal, when AllowDrag is not
            // permitted, or when the gallery lacks the Axis property.
            if (scaleInfoRO.m_dataRaw != scaleInfoRO.m_data || !scaleInfoRO.IsChangeAllowed(AllowChanges.AllowDrag) || (this.galleryProp & GalleryProp.Axis) == 0)
            {
                return false;
            }
            return this.trackBounds.Contains(x, y);
        }

        UITrackDirection DravoTec.WinForms.Internal.IUIObjectTrack.BeginMouseTrack(int x, int y)
        {
            ScaleInfoBase scaleInfoRO = ambient.ScaleInfo;
            // On horizontal charts the screen axes are swapped so that x still feeds the X axis
            // and y the Y axis.
            if (scaleInfoRO.m_bHorizontal)
            {
                ChartUtil.Swap(ref x, ref y);
            }
            AxisX axisX = null;
            AxisY axisY = null;
            ambient.GetSeriesAxes(series, out axisX, out axisY);
            double xValue = axisX.PixelToValue(scaleInfoRO, x);
            double yValue = axisY.PixelToValue(scaleInfoRO, y);
            // The offset is kept only on linear axes; on a log axis it is 0, so the point takes
            // the cursor's value. For example, grabbing at 52 on a point valued 50 gives offset 2,
            // and moving the cursor to 60 then stores 58.
            if (axisY.LogBase == 0.0)
            {
                this.offsetY = yValue - scaleInfoRO.m_data.Y[series, point];
            }
            else
            {
                this.offsetY = 0.0;
            }
            // offsetX is set only when X data is used; it is read only on that same path in
            // MouseTracking.
            if (scaleInfoRO.m_bUseXData)
            {
                if (axisX.LogBase == 0.0)
                {
                    this.offsetX = xValue - scaleInfoRO.m_data.X[series, point];
                }
                else
                {
                    this.offsetX = 0.0;
                }
            }
            // Label layout is suspended for the whole drag and resumed in EndMouseTrack.
            chart.AllSeries.PointLabelOrganizer.Suspend();
            // X data lets the point move both ways; otherwise it moves only along the value axis,
            // which is horizontal on horizontal charts.
            if (scaleInfoRO.m_bUseXData)
            {
                return UITrackDirection.Horizontal | UITrackDirection.Vertical;
            }
            if (scaleInfoRO.m_bHorizontal)
            {
                return UITrackDirection.Horizontal;
            }
            return UITrackDirection.Vertical;
        }

        void DravoTec.WinForms.Internal.IUIObjectTrack.MouseTracking(int x, int y)
        {
            ScaleInfoBase scaleInfoRO = ambient.ScaleInfo;
            if (scaleInfoRO.m_bHorizontal)
            {
                ChartUtil.Swap(ref x, ref y);
            }
            AxisX axisX = null;
            AxisY axisY = null;
            ambient.GetSeriesAxes(series, out axisX, out axisY);
            double xValue = axisX.PixelToValue(scaleInfoRO, x) - offsetX;
            double yValue = axisY.PixelToValue(scaleInfoRO, y) - offsetY;
            CultureInfo culture = ambient.Culture;
            // Handlers of OnDataChangedByUser may set Handled; in that case the stored value is
            // kept and read back instead of being overwritten.
            PointLabelEventArgs pointLabelEventArgs = new PointLabelEventArgs(yValue.ToString(culture), series, point, axisY);
            chart.OnDataChangedByUser(pointLabelEventArgs);
            bool changed = false;
            // Both writes to Y and X happen inside one SuspendUpdate/ResumeUpdate bracket.
            scaleInfoRO.m_data.SuspendUpdate();
            if (pointLabelEventArgs.Handled)
            {
                yValue = scaleInfoRO.m_data.Y[series, point];
            }
            else
            {
                scaleInfoRO.m_data.Y[series, point] = yValue;
                changed = true;
            }
            if (scaleInfoRO.m_bUseXData)
            {
                pointLabelEventArgs = new PointLabelEventArgs(xValue.ToString(culture), series, point, axisX);
                chart.OnDataChangedByUser(pointLabelEventArgs);
                if (pointLabelEventArgs.Handled)
                {
                    xValue = scaleInfoRO.m_data.X[series, point];
                }
                else
                {
                    scaleInfoRO.m_data.X[series, point] = xValue;
                    changed = true;
                }
            }
            scaleInfoRO.m_data.ResumeUpdate();
            // When every change was handled by listeners, there is no tooltip and no repaint.
            if (!changed)
            {
                return;
            }
            if (scaleInfoRO.IsStyle(ChartStyles.ToolTips))
            {
                string text = null;
                if (scaleInfoRO.m_bUseXData)
                {
                    // With X data the tooltip shows x,y, each formatted by its own axis; otherwise
                    // it shows only y.
                    text = string.Format(culture, "{0},{1}", axisX.GetDataFormat().FormatNumber(xValue), axisY.GetDataFormat().FormatNumber(yValue));
                }
                else
                {
                    text = axisY.GetDataFormat().FormatNumber(yValue);
                }
                chart.DrawWindow.ShowText(text);
            }
            // X moves need a full data repaint. Y-only moves invalidate just this point, also
            // flagging neighbours for connected galleries unless the point is at the scroll
            // position, and passing the marker size only for marker galleries.
            if (scaleInfoRO.m_bUseXData)
            {
                Repaint(RepaintFlags.Data | RepaintFlags.Invalidate);
                return;
            }
            ((Internal.IDataAmbient)ambient).InvalidatePoint(point, this.galleryProp, (this.galleryProp & GalleryProp.Connected) != 0 && point != scaleInfoRO.m_nScrollPos, false, (this.galleryProp & GalleryProp.Marker) != 0 ? this.markerSize : 0);
        }

        void DravoTec.WinForms.Internal.IUIObjectTrack.EndMouseTrack(int x, int y)
        {
            ScaleInfoBase scaleInfoRO = ambient.ScaleInfo;
            // Clearing the bounds stops further drags until SetTrackState is called again.
            this.trackBounds = Rectangle.Empty;
            if (scaleInfoRO.IsStyle(ChartStyles.ToolTips))
            {
                chart.DrawWindow.Hide();
            }
            chart.AllSeries.PointLabelOrganizer.Resume();
        }

        bool DravoTec.WinForms.Internal.Highlight.IHighlightObject.IsHighlight(Chart sender, object contextData, Internal.Highlight.HighlightEventArgs args)
        {
            // contextData must be a SeriesPointIndex, as produced by ContextData; these locals
            // shadow the fields, which stay unchanged.
            SeriesPointIndex seriesPointIndex = (SeriesPointIndex)contextData;
            int series = seriesPointIndex.series;
            int point = seriesPointIndex.point;

            // Point-level attributes take priority when the chart serializes points and
            // highlighting does not ignore point attributes.
            if (chart.ShouldSerializePoint() && !chart.Highlight.IgnorePointAttributes)
            {
                PointAttributes pointAttributes = chart.Points.GetOrCreate(series, point);
                if (pointAttributes != null)
                {
                    args.Resolver = new Internal.Highlight.PointAttributesResolver(chart, pointAttributes);
                }
            }

            if (args.Resolver == null)
            {
                Pane pane = null;
                ScaleInfoBase scaleInfoRO = ambient.ScaleInfo;
                // One-series galleries, a series count not above AllSeries.GetIndex(), or a
                // negative series all drop the series index and force immediate highlighting.
                if ((scaleInfoRO.m_dwTypeProp & GalleryProp.OneSeries) != 0 || scaleInfoRO.m_seriesCount <= chart.AllSeries.GetIndex() || series < 0)
                {
                    args.Mode = Internal.Highlight.HighlightModes.Immediate;
                    series = -1;
                }
                else if (scaleInfoRO.m_paneInfo == null)
                {
                    // Without pane info, EachBar keeps the point and drops the series; otherwise
                    // the point is dropped and the whole series is targeted.
                    if (scaleInfoRO.IsFlag(AttributesFlags.EachBar))
                    {
                        series = -1;
                    }
                    else
                    {
                        point = -1;
                    }
                }
                else
                {
                    pane = chart.Series[series].Pane;
                    // A pane holding only this series drops the series index, while shared panes
                    // follow the same EachBar rule as above.
                    if (scaleInfoRO.m_paneInfo[pane.Index].seriesCount != 1)
                    {
                        if (scaleInfoRO.IsFlag(AttributesFlags.EachBar))
                        {
                            series = -1;
                        }
                        else
                        {
                            point = -1;
                        }
                    }
                    else
                    {
                        series = -1;
                    }
                }
                // The last argument is the originally hit point, passed even when the local point
                // index was cleared above.
                args.Resolver = new Internal.Highlight.SeriesPointResolver(chart, series, point, pane, hitType == HitType.Series, highlightFlag, seriesPointIndex.point);
            }
            return true;
        }

        /// <summary>
        /// Read-only access to the indices given at construction.
        /// </summary>
        public int SeriesIndex()
        {
            return series;
        }

        public int PointIndex()
        {
            return point;
        }
    }
}
