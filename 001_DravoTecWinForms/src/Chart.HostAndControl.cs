/*
 * This part of the chart control links it to its hosted window (chartHost), its frame layout,
 * adornments, data providers and highlight manager, mostly by forwarding calls or turning
 * notifications into Repaint flags. Those flags gather in scaleInfo.m_pendingUpdates, and OnPaint
 * applies them before the frame paints, so invalidation and layout changes are deferred until the
 * next paint. Keyboard, focus and wheel input first go to a keyboard extension, then to the
 * highlight manager, and otherwise scroll the X or Y axis and raise OnUserScroll. It also handles
 * parent back-color tracking, one-time personalization restore, and export to streams or the
 * clipboard.
 */
using System;
using System.IO;
using System.Data;
using System.Xml.Serialization;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Drawing.Imaging;
using DravoTec.WinForms.Adornments;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Permissions;
using System.Text;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;

namespace DravoTec.WinForms
{
    /// <summary>
    /// A Chart Control for the Windows Forms Platform.
    /// </summary>
    public partial class Chart : Control,
        IDeserializationCallback,
        IFrameClient,
        IAdornmentHost,
        IContainerX,
        IDualData,
        IDataAmbient,
        IPaintDCHost,
        IPersistable,
        ISerializable,
        ISupportInitialize,
        IMouseEventSink
    {
        /// <summary>
        /// Returns a lazily built PointAttributes that is stored in a static field and shared by
        /// every later call for the same case, so a change made to the returned object is seen by
        /// all charts. Lines gets width 2 and marker size 4, and Bar gets default attributes. Pie
        /// gets one of two bordered variants, chosen by highlight support, and any other gallery
        /// returns null.
        /// </summary>
        internal static PointAttributes GetPointAttributes(Gallery gallery, object highlightSource)
        {
            bool canHighlight = false;
            DravoTec.WinForms.Internal.Highlight.IHighlightManager highlightManager = null;

            switch (gallery)
            {
                case Gallery.Lines:
                    if (DravoTec.WinForms.Chart.linePointAttributes == null)
                    {
                        linePointAttributes = new PointAttributes();
                        linePointAttributes.Line.Width = 2;
                        linePointAttributes.MarkerSize = 4;
                    }
                    return linePointAttributes;
                case Gallery.Bar:
                    if (DravoTec.WinForms.Chart.plainPointAttributes == null)
                    {
                        plainPointAttributes = new PointAttributes();
                    }
                    return plainPointAttributes;
                case Gallery.Pie:
                    // A source that is not an IHighlightManager counts as unable to highlight.
                    // Otherwise the manager is asked about series highlighting with an empty
                    // SeriesPointInfo, and any answer other than No counts as support.
                    highlightManager = highlightSource as DravoTec.WinForms.Internal.Highlight.IHighlightManager;
                    canHighlight = (highlightManager != null) && ((highlightManager.CanHighlight(DravoTec.WinForms.Internal.Highlight.HighlightType.Series, new DravoTec.WinForms.Internal.Highlight.SeriesPointInfo()) != DravoTec.WinForms.Internal.Highlight.Highlightable.No));
                    // Without highlight support, pies get width-2 borders drawn between segments;
                    // with support they get a plain width-2 border.
                    if (!canHighlight)
                    {
                        if (DravoTec.WinForms.Chart.segmentBorderPointAttributes == null)
                        {
                            segmentBorderPointAttributes = new PointAttributes();
                            segmentBorderPointAttributes.Border.BetweenSegments = true;
                            segmentBorderPointAttributes.Border.Width = 2;
                        }
                        return segmentBorderPointAttributes;
                    }
                    if (DravoTec.WinForms.Chart.borderedPointAttributes == null)
                    {
                        borderedPointAttributes = new PointAttributes();
                        borderedPointAttributes.Border.Width = 2;
                    }
                    return borderedPointAttributes;
            }
            return null;
        }

        /// <summary>
        /// Highlights the specified object and locks the highlight.
        /// </summary>
        /// <param name="uiObject"></param>
        internal void HighlightObject(DravoTec.WinForms.Internal.IUIObject uiObject)
        {
            // When highlighting is disabled the method returns before showing anything or changing
            // highlightActive. The object is shown as if picked with the right mouse button.
            DravoTec.WinForms.Internal.Highlight.IHighlightManager ihighlightmanager = this.highlightAttributes as DravoTec.WinForms.Internal.Highlight.IHighlightManager;
            if (!this.highlightAttributes.Enabled) return;                        
            ihighlightmanager.ShowHighlightedObject(uiObject, System.Windows.Forms.MouseButtons.Right);
            // The lock taken here is balanced by Lock(-1) in ReleaseHighlight. highlightActive
            // guarantees that it is taken and released only once.
            if (!this.highlightActive)
            {
                ihighlightmanager.Lock(1);
            }
            this.highlightActive = true;
            this.highlightState.objectHighlighted = true;
        }

        /// <summary>
        /// Resets auto-highlight.
        /// </summary>
        /// <param name="clearHighlight"></param>
        internal void ReleaseHighlight(bool clearHighlight)
        {
            DravoTec.WinForms.Internal.Highlight.IHighlightManager ihighlightmanager = null;

            // This does nothing unless HighlightObject took the lock, so repeated calls never
            // drive the lock count below its starting value.
            if (this.highlightActive)
            {
                this.highlightActive = false;
                ihighlightmanager = this.highlightAttributes;
                ihighlightmanager.Lock(-1);
                // Passing null to ClearHighlight removes whatever highlight is currently shown;
                // with false, the highlight stays visible but is no longer locked.
                if (clearHighlight)
                {
                    ihighlightmanager.ClearHighlight(null);
                }
            }
        }

        /// <summary>
        /// Creates new graphics instance
        /// </summary>
        /// <returns></returns>
        private IGraphicsEx CreateGraphicsEx()
        {
            // The GraphicsEx wraps a Graphics created on this control, not on chartHost as
            // IContainerX.CreateGraphics does.
            return new GraphicsEx(this.CreateGraphics());
        }

        #region miscellaneous

        private Color DefaultPageColor
        {
            get
            {
                Color color;

                // Reading Parent can raise SecurityException in partial trust, so that case falls
                // back to white, the same as having no parent.
                try
                {
                    if (this.Parent != null)
                    {
                        color = this.Parent.BackColor;
                    }
                    else
                    {
                        color = Color.White;
                    }
                }
                catch (SecurityException)
                {
                    color = Color.White;
                }

                return color;
            }
        }

        #endregion

        #region IAmbientDisplay interface implementation
        void IAmbientDisplay.ShowContextMenu(Point location, IUIObject uiObject, bool flag)
        {
            this.chartHost.ShowContextMenu(location, uiObject, flag);
        }
        #endregion

        #region IAmbient interface implementation
        void IAmbient.SetFocus()
        {
            this.Focus();
        }
        #endregion

        #region IDataAmbient interface implementation
        void IDataAmbient.InvalidatePoint(int point, GalleryProp galleryProp, bool layout, bool repaint, int series)
        {
            // The data grid is repainted only when ChartCommands reports it visible, so a hidden
            // grid does not cost a redraw on every point change.
            this.chartHost.InvalidatePoint(point, galleryProp, layout, repaint, series);
            if (ChartCommands.IsBarVisible(this.dataGrid))
            {
                this.dataGrid.Repaint();
            }
        }

        void IDataAmbient.ScrollPlotArea(int amount, bool horizontal, bool relative)
        {
            this.chartHost.ScrollPlotArea(amount, horizontal, relative);
        }

        PropertyDescriptorCollection IDataAmbient.CurrentDataSourceColumns
        {
            get
            {
                IDataProvider dataprovider = null;

                // No DataSource gives null, while a DataSource with no matching provider gives an
                // empty collection, so callers can tell "no source" from "source with no columns".
                if (this.DataSource == null)
                {
                    return null;
                }

                dataprovider = this.DataSourceSettings.GetDataProvider();

                if (dataprovider == null)
                {
                    return new PropertyDescriptorCollection(new PropertyDescriptor[0]);
                }

                return dataprovider.GetItemProperties();
            }
        }

        PropertyDescriptorCollection IDataAmbient.GetDataSourceColumns(object dataSource)
        {
            // Unlike CurrentDataSourceColumns, this returns null when no provider can be detected
            // for the given object.
            IDataProvider dataprovider = DataSourceSettings.DetectDataProvider(dataSource, this);            
            if (dataprovider == null)
            {
                return null;
            }
            return dataprovider.GetItemProperties();
        }
        #endregion

        #region IAdornmentHost interface implementation
        void IAdornmentHost.OnAdornmentDirty(bool layout, bool recalc)
        {
            // A change that does not affect layout only repaints at once and marks ContainerHook.
            // A layout change is deferred with Bubble and also recalculates when recalc is true.
            if (!layout)
            {
                this.Repaint(RepaintFlags.LocationX | RepaintFlags.Repaint | RepaintFlags.ContainerHook);
                return;
            }
            this.Repaint(recalc ? (RepaintFlags.Recalc | RepaintFlags.Bubble) : RepaintFlags.Bubble);
        }

        void IAdornmentHost.RecalcLayout(bool recalc)
        {
            this.Repaint(recalc ? (RepaintFlags.Recalc | RepaintFlags.Bubble) : RepaintFlags.Bubble);
        }        
        #endregion

        #region IContainerX interface implementation

        Graphics IContainerX.CreateGraphics()
        {
            return chartHost == null ? null : chartHost.CreateGraphics();
        }

        void IContainerX.Invalidate(System.Drawing.Rectangle rect)
        {
            // While IgnoreInvalidate is set in internalFlags, invalidation requests are dropped
            // and ContainerHook is not added to the pending updates.
            if ((internalFlags & ChartInternalFlags.IgnoreInvalidate) != 0)
            {
                return;
            }

            // An empty rectangle means the whole host window is invalidated rather than no area.
            if (rect.IsEmpty)
            {
                chartHost.Invalidate();
            }
            else
            {
                chartHost.Invalidate(rect);
            }
            // Recording ContainerHook means the next paint knows the container asked for an
            // update.
            scaleInfo.m_pendingUpdates |= RepaintFlags.ContainerHook;
        }

        object IContainerX.Window
        {
            get
            {
                return chartHost;
            }
        }

        #endregion

        #region IFrameClient interface implementation
        void IFrameClient.LayoutClient(BarLayoutEventArgs args, LayoutClientState state)
        {
            // Layout places chartHost at the rectangle from the frame. PreLayout marks everything
            // dirty. PreLayoutPaint also updates scale info for the given graphics, passing
            // whether the Print flag is set. Any other state is ignored.
            switch (state)
            {
                case LayoutClientState.Layout:
                    this.chartHost.SetBounds(args.m_rect.X, args.m_rect.Y, args.m_rect.Width, args.m_rect.Height);
                    this.Repaint(RepaintFlags.Repaint | RepaintFlags.Layout);
                    return;
                case LayoutClientState.PreLayout:
                    this.Repaint(RepaintFlags.Everything);
                    return;
                case LayoutClientState.PreLayoutPaint:
                    this.Repaint(RepaintFlags.Layout);
                    this.UpdateScaleInfo(args.m_gx, ((args.m_flags & LayoutFlag.Print) != 0), ref args.m_rect);
                    return;
                case LayoutClientState.LayoutPaint:
                    this.Repaint(RepaintFlags.Layout);
                    return;
            }
        }
        #endregion

        #region IMouseEventSink Members

        void IMouseEventSink.MouseDown(HitTestEventArgs e)
        {
            // Forwarding to the control's own On methods raises the chart's public mouse events
            // for hits reported by the hosted window.
            OnMouseDown(e);
        }

        void IMouseEventSink.MouseUp(HitTestEventArgs e)
        {
            OnMouseUp(e);
        }

        void IMouseEventSink.MouseMove(HitTestEventArgs e)
        {
            OnMouseMove(e);
        }

        void IMouseEventSink.MouseClick(HitTestEventArgs e)
        {
            OnMouseClick(e);
        }

        void IMouseEventSink.MouseDoubleClick(HitTestEventArgs e)
        {
            OnMouseDoubleClick(e);
        }
        #endregion

        #region control overrides
        /// <summary>
        /// OnMouseEnter
        /// </summary>
        /// <param name="e"></param>
        protected internal new void OnMouseEnter(EventArgs e)
        {
            // The new modifier hides the base method so it can be called as protected internal by
            // code in this assembly.
            base.OnMouseEnter(e);
        }

        /// <summary>
        /// OnMouseLeave
        /// </summary>
        /// <param name="e"></param>
        protected internal new void OnMouseLeave(EventArgs e)
        {
            base.OnMouseLeave(e);
        }

        protected override void OnGotFocus(System.EventArgs e)
        {
            // If the keyboard extension handles the focus change, the base method is skipped and
            // the GotFocus event is not raised.
            if (extensions != null && extensions.InvokeMethod(ExtensionTarget.Keyboard, DravoTec.WinForms.Internal.IKeyboardXMethod.SetFocus, new object[] { true }))
                return;
            base.OnGotFocus(e);
        }

        protected override void OnLostFocus(System.EventArgs e)
        {
            if (extensions != null && extensions.InvokeMethod(ExtensionTarget.Keyboard, DravoTec.WinForms.Internal.IKeyboardXMethod.SetFocus, new object[] { false }))
                return;
            base.OnLostFocus(e);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            // One wheel notch reports a Delta of 120, so each notch scrolls one position. Because
            // the division is integer division, a Delta of 60 scrolls nothing.
            const int wheelDelta = 120;

            base.OnMouseWheel(e);
            // On a vertical chart, rolling away from the user (Delta +120) lowers
            // AxisX.ScrollPosition by 1. On a horizontal chart the sign is reversed and the
            // position rises by 1.
            if (!this.scaleInfo.m_bHorizontal)
            {
                this.AxisX.ScrollPosition -= e.Delta / wheelDelta;
            }
            else
            {
                this.AxisX.ScrollPosition += e.Delta / wheelDelta;
            }
            OnUserScroll(new AxisEventArgs(this.AxisX));
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            int scrollStep = 0, lScroll = 0;

            // A keyboard extension that handles the key stops all further processing, including
            // the base KeyDown event.
            if (extensions != null && extensions.InvokeMethod(ExtensionTarget.Keyboard, DravoTec.WinForms.Internal.IKeyboardXMethod.KeyDown, new object[] { e }))
                return;

            base.OnKeyDown(e);

            scrollStep = lScroll = 0;
            if (e.Handled)
            {
                return;
            }
            // While the highlight manager is highlighting, it receives every key and no scrolling
            // takes place.
            if (this.highlightAttributes.IsHighlighting)
            {
                this.highlightAttributes.HandleKey(true, e, this.chartHost);
                return;
            }
            switch (e.KeyCode)
            {
                // End moves by the distance left to ScrollSize. For example, ScrollSize 50 and
                // position 20 give a step of 30, which ends at 50.
                case Keys.End:
                    scrollStep = this.AxisX.ScrollSize - this.AxisX.ScrollPosition;
                    break;
                // Page moves are scaleInfo.m_nNumMark divided by AxisX.CurrentStep, truncated
                // toward zero. For example, 10 and 3 give a step of 3.
                case Keys.PageDown:
                    scrollStep = (int)(this.scaleInfo.m_nNumMark / this.AxisX.CurrentStep);
                    break;
                case Keys.PageUp:
                    scrollStep = -(int)(this.scaleInfo.m_nNumMark / this.AxisX.CurrentStep);
                    break;
                // Home steps back by the current position, so the result is position 0.
                case Keys.Home:
                    scrollStep = -this.AxisX.ScrollPosition;
                    break;
                case Keys.Left:
                    scrollStep = -1;
                    break;
                // Up and Down set lScroll, which drives AxisY, while Left, Right, Home, End and
                // the page keys drive AxisX.
                case Keys.Up:
                    lScroll = 1;
                    break;
                case Keys.Right:
                    scrollStep = 1;
                    break;
                case Keys.Down:
                    lScroll = -1;
                    break;
            }
            // On a horizontal chart the two steps swap, so Up and Down move AxisX and Left, Right
            // and the page keys move AxisY.
            if (this.scaleInfo.m_bHorizontal)
            {
                DravoTec.WinForms.ChartUtil.Swap(ref scrollStep, ref lScroll);
            }
            // OnUserScroll is raised only for an axis that actually received a nonzero step, and
            // the X axis is handled before the Y axis.
            if (scrollStep != 0)
            {
                this.AxisX.ScrollPosition += scrollStep;
                OnUserScroll(new AxisEventArgs(this.AxisX));
            }
            if (lScroll != 0)
            {
                this.AxisY.ScrollPosition += lScroll;
                OnUserScroll(new AxisEventArgs(this.AxisY));
            }
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            if (extensions != null && extensions.InvokeMethod(ExtensionTarget.Keyboard, DravoTec.WinForms.Internal.IKeyboardXMethod.KeyUp, new object[] { e }))
                return;
            base.OnKeyUp(e);

            // Key-up reaches the highlight manager only while it is highlighting. Unlike KeyDown,
            // no scrolling is done here.
            if (this.highlightAttributes.IsHighlighting)
            {
                this.highlightAttributes.HandleKey(false, e, this.chartHost);
            }
        }

        protected override void OnHandleDestroyed(EventArgs e)
        {
            // Personalization is saved automatically when the handle goes away for a reason other
            // than disposal, and only when there are unsaved changes and AutoSave is on.
            if (!this.Disposing && this.Dirty && this.personalizeAttributes.AutoSave)
            {
                this.personalizeAttributes.Save();
            }

            base.OnHandleDestroyed(e);
        }

        protected override void OnResize(EventArgs e)
        {
            // HasSize is set before the base call, so the frame counts as sized while Resize
            // handlers run. The Bubble flag makes the next paint recompute layout.
            this.frame.HasSize = true;
            base.OnResize(e);
            this.Repaint(RepaintFlags.Bubble);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            IGraphicsEx gx = null;
            Rectangle rect;

            // Painting is skipped while serialization is in progress.
            if (this.IsSerializing)
            {
                return;
            }

            gx = new GraphicsEx(e.Graphics);
            rect = this.ClientRectangle;

            if ((this.scaleInfo.m_pendingUpdates & RepaintFlags.Bubble) != 0)
            {
                // Pending updates are applied only when Bubble is set. The second argument is true
                // only when Recalc is set as well: Bubble alone gives false, and Bubble plus
                // Recalc gives true.
                this.ApplyPendingUpdates(gx, (this.scaleInfo.m_pendingUpdates & (RepaintFlags.Recalc | RepaintFlags.Bubble)) == (RepaintFlags.Recalc | RepaintFlags.Bubble));
            }

            frame.Paint(gx, ref rect, PaintBar.Frame | PaintBar.Client);
        }

        #endregion

        #region packed bits

        private void OnParentBackColorChanged(object sender, System.EventArgs e)
        {
            Invalidate();
        }

        protected override void OnParentChanged(EventArgs e)
        {
            try
            {
                // The old parent's subscription is removed first, so a control that is moved
                // between parents never stays subscribed to two of them.
                if (this.backColorSource != null)
                {
                    this.backColorSource.BackColorChanged -= this.backColorChangedHandler;
                    this.backColorSource = null;
                }

                if (this.Parent != null)
                {
                    // The handler is created once and reused so that the later unsubscribe removes
                    // the exact delegate that was added.
                    if (this.backColorChangedHandler == null)
                    {
                        this.backColorChangedHandler = new System.EventHandler(this.OnParentBackColorChanged);
                    }

                    this.Parent.BackColorChanged += this.backColorChangedHandler;
                    this.backColorSource = this.Parent;
                }

                this.Invalidate();
            }
            catch (SecurityException)
            {
            }
        }

        #endregion

        #region misc events

        internal void RestorePersonalization()
        {
            // Restoring is skipped in the designer and after it has already run once, until
            // ClearStateFlags resets the flag.
            if (this.DesignMode)
            {
                return;
            }
            if ((internalFlags & ChartInternalFlags.PersonalizationRestored) != 0)
            {
                return;
            }
            // When no saved state can be restored but restoring is enabled, the current settings
            // are recorded as the default.
            if (!this.personalizeAttributes.CanRestore && this.personalizeAttributes.EnableRestore)
            {
                this.personalizeAttributes.SetAsDefault();
            }
            // The flag is set even when neither branch ran, so later calls return early.
            internalFlags |= ChartInternalFlags.PersonalizationRestored;
        }

        internal void ClearStateFlags()
        {
            this.internalFlags &= ~ChartInternalFlags.PersonalizationRestored;
        }

        /// <summary>
        /// ToString override for text output.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            // The control's Name is used as its text form.
            return this.Name;
        }

        #endregion

        #region Public interface

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Size ExportImageSize
        {
            // The size is only stored here. It is hidden from the property grid and from designer
            // code generation.
            get { return this.exportImageSize; }
            set { this.exportImageSize = value; }
        }

        /// <summary>
        /// Exports the rendering of the chart to the specified stream in the specified file format
        /// </summary>
        /// <param name="format"></param>
        /// <param name="stream"></param>
        public void Export(FileFormat format, Stream stream)
        {
            // Text is written as UTF-8 without a byte order mark, and Bitmap as PNG. Xml is
            // written with invariant culture under a CHARTFX root. Any other value throws
            // InvalidEnumArgumentException.
            switch (format)
            {
                case FileFormat.Text:
                    this.ExportText(stream, new UTF8Encoding(false));
                    break;
                case FileFormat.Bitmap:
                    // The using block disposes the rendered bitmap after it has been written to
                    // the stream.
                    using (Bitmap bmp = this.RenderBitmap(null))
                        bmp.Save(stream, ImageFormat.Png);
                    break;
                case FileFormat.Metafile:
                    // Where there is no metafile encoder (Mono), the picture is written as PNG, as GDI+ does.
                    using (Bitmap bmp = this.RenderBitmap(null))
                        bmp.Save(stream, Array.Exists(ImageCodecInfo.GetImageEncoders(), c => c.FormatID == ImageFormat.Emf.Guid) ? ImageFormat.Emf : ImageFormat.Png);
                    break;
                case FileFormat.Xml:
                    {
                        // The writer is disposed right after serialization, which completes the
                        // XML output before the method returns.
                        XmlPersistWriter writer = new XmlPersistWriter(stream, System.Globalization.CultureInfo.InvariantCulture, PersFlags.Serialize);
                        writer.Start(this, "CHARTFX", PersFlags.Serialize);
                        ((IPersistable)this).Serialize(true, writer);
                        writer.Dispose();
                        break;
                    }
                default:
                    throw new InvalidEnumArgumentException("format", (int)format, typeof(FileFormat));
            }
        }

        public void Export(FileFormat format)
        {
            // This clipboard version supports Text, Metafile and Bitmap. Xml and any other format
            // throw with a message naming the format.
            switch (format)
            {
                case FileFormat.Text:
                    MemoryStream stream = new MemoryStream();
                    // Text is written as UTF-16 little-endian without a byte order mark, then
                    // decoded back into characters for the clipboard's UnicodeText format.
                    this.ExportText(stream, new UnicodeEncoding(false, false));
                    char[] chars = Encoding.Unicode.GetChars(stream.GetBuffer());
                    StringBuilder text = new StringBuilder(chars.Length);
                    text.Append(chars);
                    // Passing true to SetDataObject keeps the data on the clipboard after the
                    // application exits.
                    Clipboard.SetDataObject(new DataObject(DataFormats.UnicodeText, text), true);
                    stream.Close();
                    break;
                case FileFormat.Metafile:
                    Metafile metaFile = this.RenderMetafile(null);
                    // The metafile is handed to ChartUtil by its enhanced metafile handle instead
                    // of through the managed Clipboard class.
                    ChartUtil.CopyMetafileToClipboard(this, 14, metaFile.GetHenhmetafile());
                    break;
                case FileFormat.Bitmap:
                    Bitmap bitmap = this.RenderBitmap(null);
                    Clipboard.SetDataObject(new DataObject(DataFormats.Bitmap, bitmap), true);
                    // The bitmap is disposed once the clipboard call has returned.
                    bitmap.Dispose();
                    break;
                default:
                    throw new InvalidEnumArgumentException(string.Format(Culture, "Format not supported for the Clipboard ({0})", new object[] { format.ToString() }));
            }
        }

        #endregion
    }
}
