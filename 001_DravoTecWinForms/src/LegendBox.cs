/*
 * Implements a chart legend as a dockable bar. It gathers the legend collections the ambient chart
 * exposes, measures them into a grid of equal cells, and paints each item's text beside a marker
 * or a key label. Layout is lazy: events, setters and SetAmbient set the Recalc flag in
 * updateFlags, and PaintClient and GetCompactDisplaySizeAndLayout call Calculate only while it is
 * set. Calculate fills itemCount, maxWidth, maxHeight, markWidth and the row and column counts,
 * which drawing, sizing and hit testing all read. DrawItems saves the margin-inset rectangle in
 * visibleRectangle, and ItemIndexFromPoint uses it to map a point back to a cell, then replays the
 * item enumeration to find that item.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;
using DravoTec.WinForms.Internal.Highlight;
using DravoTec.WinForms.Adornments;

namespace DravoTec.WinForms
{
	/// <summary>
	/// Hidden from the toolbox; ExpandableObjectConverter lets a property grid expand this object's
	/// properties in place.
	/// </summary>
	[ToolboxItem(false), TypeConverter(typeof(ExpandableObjectConverter))]
	public sealed class LegendBox : DockableBar,
		IPersistable, IRequiresAmbient, IUIObjPaint, IDockableBarMouse, IHitTest, IHighlightSource, IUIObject, IDisposable, IHighlightTarget
	{
		/// <summary>
		/// Margins are in logical units. Before use they are converted with
		/// ScaleInfo.LogicalToPhysical, and they are doubled when both sides count.
		/// </summary>
		private const int TopMarginY = 7;
		private const int SideMarginX = 5;
		private const int DefaultExternalGap = 10;
		/// <summary>
		/// GetCommandMenu adds the numeric Dock value to this base to form the id of the command it
		/// marks as checked.
		/// </summary>
		private const int DockCommandBase = 29540;
		/// <summary>
		/// Sentinel for an item attribute that sets no font style; LookupAttrColorFont derives a
		/// new font only when the style differs from it.
		/// </summary>
		private const FontStyle NoFontStyle = (FontStyle)(-1);

		private IAmbient ambient;
		/// <summary>
		/// Total number of displayable items across all shown collections, summed by
		/// CalcItemRowSpace.
		/// </summary>
		private int itemCount;
		/// <summary>
		/// Width of the marker or key-label column; Calculate adds it into maxWidth, so every cell
		/// includes it.
		/// </summary>
		private int markWidth;
		private int columnCount;
		private int rowCount;
		/// <summary>
		/// maxWidth and maxHeight are the base cell size; maxHeight includes one trailing rowGap.
		/// </summary>
		private int maxWidth;
		private int maxHeight;
		/// <summary>
		/// Equal to the font height. It is added to maxHeight for each row and taken off once in
		/// CalcBarSize, so the last row has no gap below it.
		/// </summary>
		private int rowGap;
		/// <summary>
		/// Width of "o" in the legend font, never less than 8; used for spacing around markers and
		/// key labels.
		/// </summary>
		private int charWidth;
		private int markerSize;
		private LegendBoxStyles style;
		private AmbientColor textColor;
		private AmbientFont font;
		private ContentLayout contentLayout;
		private LegendDirtyFlags updateFlags;
		/// <summary>
		/// Client rectangle inset by the margins at the last paint. It stays empty until the first
		/// paint, so until then ItemIndexFromPoint matches no point.
		/// </summary>
		private Rectangle visibleRectangle;
		private CustomLegendItemCollection customItems;
		private LegendItemAttributesCollection itemAttr;
		private int cMarginX;
		private int cMarginY;
		/// <summary>
		/// Set by HitTest and read by HitType and ContextData; null when the last hit test was not
		/// over an item.
		/// </summary>
		private SeriesPointIndex cellSerPt;
		private HighlightLegendAttributes highlighted;

        /// <summary>
        /// Passes no ambient, so highlight setup waits until IRequiresAmbient.SetAmbient supplies
        /// one.
        /// </summary>
        public LegendBox() : this(null) { }

		/// <internalonly/>
		internal LegendBox(IAmbient ambient) : base(ElementColor.Base) 
		{
			this.ambient = ambient;
            this.style = LegendBoxStyles.ShowMenu;
            this.contentLayout = ContentLayout.Center;
			this.textColor = new AmbientColor(ElementColor.LegendBox);
			this.font = new AmbientFont();
			// Starts dirty so the first paint or size query computes the layout.
			this.updateFlags = LegendDirtyFlags.Recalc;

			// SetupHighlight reads the ambient, so it runs here only when one was given.
			if (ambient != null)
			{
				SetupHighlight();
			}

			// These initial settings match DefaultDock and DefaultDockBorder below.
			this.PlotAreaOnly = true;
			this.AutoSize = true;
			this.Dock = DockArea.Bottom;
			this.Compact = true;
			this.Border = DockBorder.Top;
			this.ExternalGap = 10;
			this.Flags |= BarFlags.SupportTitles;
			this.cMarginX = SideMarginX;
			this.cMarginY = TopMarginY;
            ZOrder = 30;
		}

		/// <summary>
		/// Rebinds the highlight object and both collections to the new ambient, and marks the
		/// layout dirty, because the ambient supplies the default font and color.
		/// </summary>
		void IRequiresAmbient.SetAmbient(IAmbient ambient)
		{
			this.ambient = ambient;
			SetupHighlight();
			AmbientUtils.SetAmbient(this.itemAttr, ambient);
			AmbientUtils.SetAmbient(this.customItems, ambient);
			updateFlags |= LegendDirtyFlags.Recalc;
		}

		/// <summary>
		/// One method handles both directions, chosen by bWrite; the value each stm.Serialize call
		/// returns is assigned back to its field.
		/// </summary>
		void IPersistable.Serialize(bool bWrite, IPersistBase stm)
		{
			Serialize(bWrite, stm);

			font.Serialize("Font", stm);

            this.contentLayout = (ContentLayout)stm.Serialize("ContentLayout", this.contentLayout, ContentLayout.Center);
            this.style = (LegendBoxStyles)stm.Serialize("Flags", this.style, LegendBoxStyles.ShowMenu);

			textColor.Serialize("TextColor", stm);

			highlighted = (HighlightLegendAttributes)stm.Serialize("Highlight",
				highlighted, "HighlightLegendAttributes", ObjFlags.None);
			stm.Serialize("MarginX", ref this.cMarginX, SideMarginX);
			stm.Serialize("MarginY", ref this.cMarginY, TopMarginY);
			this.itemAttr = (LegendItemAttributesCollection)stm.Serialize("ItemAttributes",
				this.itemAttr, "LegendItemAttributesCollection", ObjFlags.Collection);

			// Custom items exist only in streams of file version 3 or later; older streams leave
			// customItems as it was.
			if (stm.FileVersion >= 3)
			{
				this.customItems = (CustomLegendItemCollection)stm.Serialize("CustomItems", this.customItems, "CustomLegendItemCollection", ObjFlags.Collection);
			}

			if (stm.FileVersion >= 4)
			{
				// PlotAreaOnly is a property and cannot be passed by ref, so it goes through a
				// local and is written back only when reading.
				bool plotAreaOnly = this.PlotAreaOnly;

				stm.Serialize("PlotAreaOnly", ref plotAreaOnly, true);

				if (!bWrite)
				{
					this.PlotAreaOnly = plotAreaOnly;
				}
			}

			// Keeps Compact consistent with the loaded layout, the same way the ContentLayout
			// setter does.
			if (!bWrite)
			{
				this.Compact = !(this.contentLayout == ContentLayout.Spread);
			}
		}

		/// <summary>
		/// Creates the highlight object on first use, or retargets an existing one, such as one
		/// assigned by Serialize, to this bar; then it passes on the ambient and the hosting
		/// control.
		/// </summary>
		private void SetupHighlight()
		{
			if (this.highlighted == null)
			{
				this.highlighted = new HighlightLegendAttributes(this);
			}
			else
			{
				this.highlighted.Target = this;
			}

			AmbientUtils.SetAmbient(this.highlighted, this.ambient);
			this.highlighted.Control = this.Control;
		}

		/// <internalonly/>
		protected override void Dispose(bool disposing)
		{
			base.Dispose(disposing);

			this.font.Dispose();
            ChartUtil.SafeDispose(this.customItems);
		}

		public void SizeToFit()
		{
			// Calls the ambient without a null check, so it needs the bar to be attached.
			this.ambient.Repaint(RepaintFlags.ReLayout | RepaintFlags.AxisInvalidate);
		}

		/// <summary>
		/// Does nothing while the bar has no ambient.
		/// </summary>
		private void Repaint(RepaintFlags rflags)
		{
			if (this.ambient != null)
			{
				this.ambient.Repaint(rflags);
			}
		}

		/// <internalonly/>
		protected override int OnBarEvent(BarEvent barEvent, object param)
		{
			switch (barEvent)
			{
			    // Tells the highlight object about the new visibility first, then asks for a
			    // layout recalculation.
			    case BarEvent.VisibleChanged:
					if (this.highlighted != null)
					{
						this.highlighted.OnVisibleChanged((bool)param);
					}

					Repaint(RepaintFlags.RecalcLayout);
					break;
			    case BarEvent.Init:
				case BarEvent.SetDoubleBuffer:
				case BarEvent.ShowContextMenu:
				case BarEvent.ParentVisible:
			    case BarEvent.ChangeColors:
				case BarEvent.Repaint:
					break;
			    // Computes the layout for the offered size, then a grid that is not limited to
			    // that size, so the proposed bar can hold every item. If that grid differs from
			    // the current one, the next paint recomputes.
			    case BarEvent.BestSize:
			    {
					BarBestSize bbs = (BarBestSize)param;

					Size s = bbs.sizeAvail;
					Rectangle r = new Rectangle(0, 0, s.Width, s.Height);

					Calculate(bbs.graphics, ref r, bbs.printing);

					int xLeftRight = this.ambient.ScaleInfo.LogicalToPhysical(this.cMarginX * 2);
					int yTopBottom = this.ambient.ScaleInfo.LogicalToPhysical(this.cMarginY * 2);

					// Margins are removed before the grid is derived, matching what CalcBarSize
					// adds back.
					s.Width -= xLeftRight;
					s.Height -= yTopBottom;

					int rows;
					int columns;

					CalcItemGridSize(bbs.nDockPos, ref s, out rows, out columns, false);

					bbs.size = CalcBarSize(columns, rows);

					if (rows != this.rowCount || columns != this.columnCount)
					{
						this.updateFlags |= LegendDirtyFlags.Recalc;
					}

					break;
			    }
			    case BarEvent.SizeChanged:
			    {
					// A nonzero param repaints at once; the layout is marked dirty in every case.
					if ((int)param != 0)
					{
						Repaint();
					}

					this.updateFlags |= LegendDirtyFlags.Recalc;
					break;
			    }
			    case BarEvent.ChangeDock:
			    {
					// DockChanged is held until the next ChangeClient event, which turns it into a
					// one-time recalculation.
					this.updateFlags |= LegendDirtyFlags.Recalc | LegendDirtyFlags.DockChanged;
					break;
			    }
			    case BarEvent.ChangeClient:
			    {
					// Recalculates when the event reports a change or a dock change is pending,
					// and clears DockChanged so it fires only once.
					if ((bool)param || (this.updateFlags & LegendDirtyFlags.DockChanged) != 0)
					{
						this.updateFlags |= LegendDirtyFlags.Recalc;
						this.updateFlags &= ~LegendDirtyFlags.DockChanged;
					}

					break;
			    }
			    case BarEvent.PrepareGraphics:
			    {
					if (ambient != null)
					{
						// The param is cast with as, so a value that is not an IGraphicsEx reaches
						// the ambient as null.
						ambient.PrepareGraphics(param as IGraphicsEx);
					}

					break;
			    }
			}

			return 0;
		}

		/// <internalonly/>
		protected override bool PaintClient(PaintBar paint, ref PaintInfo paintInfo)
		{
			IGraphicsEx gx = paintInfo.gx;

			// The 0x3000 bits of paint are passed to Calculate as its printing argument.
			bool bTips = ((int)paint & 0x3000) != 0;
			Rectangle rect = paintInfo.rClient;

			// Recalculates only when the layout is dirty and bit 1 of paint is set; otherwise it
			// draws with the stored grid.
			if ((this.updateFlags & LegendDirtyFlags.Recalc) != 0 && ((int)paint & 1) != 0)
			{
				Calculate(gx, ref rect, bTips, ref paintInfo.rMain);
			}

			// DrawItems returns true when the grid is empty and false after drawing.
			return DrawItems(gx, rect);
		}

		/// <internalonly/>
		protected override Size GetCompactDisplaySizeAndLayout(IGraphicsEx gx, Rectangle r, out ContentLayout layout)
		{
			if ((this.updateFlags & LegendDirtyFlags.Recalc) != 0)
			{
				Calculate(gx, ref r, false);
			}

		    layout = this.contentLayout;

			return CalcBarSize(columnCount, rowCount);
		}

		/// <summary>
		/// Width is columns × maxWidth plus both side margins plus 1. Height takes off one rowGap,
		/// because maxHeight carries a trailing gap the last row does not need. At a 1:1 scale with
		/// 3 columns of 60, 2 rows of 26, and gap 13: width 180+10+1=191, height 52+14−13+1=54.
		/// </summary>
		private Size CalcBarSize(int columns, int rows)
		{
			int leftRightM = ambient.ScaleInfo.LogicalToPhysical(cMarginX * 2);
			int topBottomM = ambient.ScaleInfo.LogicalToPhysical(cMarginY * 2);

			return new Size(columns * maxWidth + leftRightM + 1, rows * maxHeight + topBottomM - rowGap + 1);
		}

        #region IDockableBarMouse Members

        /// <internalonly/>
        bool IDockableBarMouse.OnMouseDown(MouseEventArgs Arguments)
        {
            return false;
        }

		/// <internalonly/>
        bool IDockableBarMouse.OnMouseMove(MouseEventArgs Arguments)
        {
            // Each mouse callback forwards to the highlight object and returns false.
            highlighted.OnMouseMoveEvent(Arguments, this);
            return false;
        }

		/// <internalonly/>
        bool IDockableBarMouse.OnMouseUp(MouseEventArgs Arguments)
        {
            highlighted.OnMouseClick(Arguments, this);
            return false;
        }

		/// <internalonly/>
        void IDockableBarMouse.OnMouseLeave()
        {
            highlighted.OnMouseLeave(this);
        }

		/// <internalonly/>
        void IDockableBarMouse.OnMouseEnter()
        {
            highlighted.OnMouseEnter(this);
        }

		/// <internalonly/>
        void IDockableBarMouse.OnMouseHover()
        {
            highlighted.OnMouseHover(this);
        }

		/// <internalonly/>
        void IDockableBarMouse.OnCancel()
        {
        }

        #endregion

        #region IHighlightSource Members

        /// <summary>
        /// Maps the point to an item, then lets the owning collection fill the highlight arguments
        /// for that item's index.
        /// </summary>
        bool IHighlightSource.IsHighlight(Chart chart, Point p, HighlightEventArgs eDataPoint)
        {
            ILegendItemCollection itemsPassed;
            ILegendBoxItem itemPassed;
            int resultIndex;

            if (ItemIndexFromPoint(p, out itemsPassed, out itemPassed, out resultIndex))
            {
                return itemsPassed.GetHighlightArgs(chart,resultIndex, eDataPoint);
            }

            return false;
        }

        void IHighlightSource.ResetMouse()
        {
            ResetMouseEventArgs();
        }

        #endregion

        #region IHighlightTarget Members

		/// <internalonly/>
        void IHighlightTarget.OnHighlightChanged(object sender, HighlightEventArgs e)
        {
			// A global change only updates the highlight source mode, without repainting.
			// Transitions are ignored. Every other change repaints.
			HighlightModes mode = e.Mode;

			if ((mode & HighlightModes.GlobalChange) != 0)
			{
				this.highlighted.SourceMode(mode);

				return;
			}

			if ((mode & HighlightModes.Transition) != 0)
			{
				return;
			}

			this.Repaint();
        }

        #endregion

        #region IUIObjPaint Members

        void IUIObjPaint.GetPaintLocation(out Object Parent, out Rectangle Region)
        {
            Parent = Control;
            Region = PaintRectangle;
        }

        #endregion

        #region IHitTest Members

		/// <internalonly/>
        IHitTestElement IHitTest.HitTest(int x, int y)
        {
			// Always returns the bar itself; cellSerPt records whether, and on which item index,
			// the point landed, for HitType and ContextData.
			ILegendItemCollection itemsHit;
			ILegendBoxItem itemHit;
			int resultIndex;

			this.cellSerPt = null;

			if (ItemIndexFromPoint(new Point(x, y), out itemsHit, out itemHit, out resultIndex))
			{
				this.cellSerPt = new SeriesPointIndex(resultIndex, 0);
			}

            return this;
        }

        HitType IHitTestElement.HitType
        {
			get
			{
				if (this.cellSerPt == null)
				{
					return HitType.SomeObject;
				}

				return HitType.PointValue;
			}
        }

		object IHitTestElement.ContextData
		{
			get
			{
				return this.cellSerPt;
			}
		}

        #endregion

        #region IUIObject Members

        int IUIObject.GetCommandMenu()
        {
            // Marks as checked the dock command that matches the current Dock; ambient must be
            // set.
            CommandId id = (CommandId)(DockCommandBase + (int)Dock);

            ICommand cmd = ambient.GetCommand(id);

            cmd.Checked = true;

            return 99;
        }

		/// <internalonly/>
        void IUIObject.OnCommandEvent(object sender, CommandsEventArgs ce, ref bool dirty)
        {
            // ToolLeft takes the new dock area from nID2; Font opens the font editor, which may
            // set dirty. Other ids are ignored.
            CommandId id = (CommandId)ce.nID;

            switch (id)
            {
                case CommandId.ToolLeft:

                    Dock = (DockArea)ce.nID2;
					break;
                case CommandId.Font:

                    Font = ChartUtil.EditFont(this.Font, ref dirty);
					break;
            }
        }

		/// <internalonly/>
        string IUIObject.GetString(UIString what)
        {
            // Only the Name request is answered, with GetId; everything else gets null.
            UIString attr = what;
            if (attr == UIString.Name)
            {
                return GetId();
            }
            return null;
        }

		/// <internalonly/>
        object IUIObject.GetValue(UIValue what)
        {
            return null;
        }

		/// <internalonly/>
        bool IUIObject.MouseTrack(int x, int y)
        {
            return false;
        }

        #endregion

        /// <summary>
        /// One MarkHitDetector serves every collection, and row and column are shared by ref, so
        /// the grid continues across collection boundaries. Drawing starts at the inset top-left
        /// corner.
        /// </summary>
        private bool DrawItems(IGraphicsEx dc, Rectangle rect)
        {
			if (this.rowCount == 0 || this.columnCount == 0)
			{
				return true;
			}

			Rectangle rectOld = rect;

			ScaleInfoBase scaleInfo = ambient.ScaleInfo;

			// The inset rectangle bounds the drawing and is kept for hit testing.
			rect.Inflate(-scaleInfo.LogicalToPhysical(cMarginX), -scaleInfo.LogicalToPhysical(cMarginY));

			visibleRectangle = rect;

			MarkHitDetector pli = new MarkHitDetector(ambient as Chart, dc);
			pli.AttributesGlobal.markerSize = (short)this.markerSize;

			Rectangle r = Rectangle.Empty;
			Rectangle rectText = r;

			r.X = rectText.X = rect.X;
			r.Y = rectText.Y = rect.Y;

			int itemWidth;
			int itemHeight;

			CalcItemSize(rect, out itemWidth, out itemHeight);

			DrawTextStyles dts = DrawTextStyles.None;

			// The Wordbreak style wraps item text; without it each item is one line.
			if ((this.style & LegendBoxStyles.Wordbreak) == 0)
			{
				dts |= DrawTextStyles.SingleLine;
			}
			else
			{
				dts |= DrawTextStyles.WordBreak;
			}

			// In Spread layout without word wrapping, text is centred vertically in the taller
			// cell: itemHeight 40 and maxHeight 26 move it down by 7.
			if (this.contentLayout == ContentLayout.Spread && (this.style & LegendBoxStyles.Wordbreak) == 0)
			{
				r.Y += (itemHeight - this.maxHeight) / 2;
			}

			// Left-to-right text starts after the marker column; right-to-left text starts at the
			// left edge, with the marker to its right.
			if (!IsRightToLeft)
			{
				r.X += this.markWidth;
			}

			int row = 0;
			int column = 0;

			foreach (ILegendItemCollection sc in GetLegendCollections())
			{
				PaintItems(pli, sc, rect, ref r, ref rectText, ref row, ref column,
					itemWidth, itemHeight, dts, ref rectOld);
			}

			pli.EndPaint();

			return false;
        }

		/// <summary>
		/// Walks one collection, drawing each item's text and then its key label or marker, cell by
		/// cell. In detection mode it fills the detector's brush instead of drawing text, and
		/// returns true as soon as DetectCheck reports a hit.
		/// </summary>
		private bool PaintItems(MarkHitDetector pli,
            ILegendItemCollection items,
			Rectangle rect, ref Rectangle r, ref Rectangle rectText,
			ref int row, ref int column, int itemWidth, int itemHeight,
			DrawTextStyles textStyle, ref Rectangle clipRectangle)
		{
			bool result = false;
			bool drawMarks = false;
			int markHeight = 0;
			// The bottom of the unshrunk client rectangle; rows are clipped to it and HidePartial
			// is measured against it.
			int maxItemHeight = clipRectangle.Bottom;

			// A collection attribute may derive a new font; fontCreated records that it must be
			// disposed after the loop.
			Font itemFont = Font;
			Font baseFont = itemFont;
			bool fontCreated = false;

			Color textColor = pli.IsStyle(ChartStyles.Monochrome) ? Color.Black : TextColor;
			bool invertIndices = false;

			if (this.itemAttr != null)
			{
				LegendItemAttributes attr = this.itemAttr.Lookup((ILegendBoxItemCollection)items);

				if (attr != null)
				{
					LookupAttrColorFont(attr, ref textColor, ref itemFont);

					// LookupAttrColorFont returns a different object only when it built a new
					// font, so comparing references detects creation.
					if (itemFont != baseFont)
					{
						fontCreated = true;
						baseFont = itemFont;
					}

					invertIndices = attr.Inverted;
				}
			}

			StringAlignment textAlign = IsRightToLeft ? StringAlignment.Far : StringAlignment.Near;
			StringAlignment lineAlign = StringAlignment.Near;

			pli.SetHighlight(false);
			// BeforeLoop reports whether markers are drawn; markHeight stays 0 when they are not.
			items.BeforeLoop(pli, invertIndices, true, ref drawMarks);

			if (drawMarks)
			{
				markHeight = itemHeight;
			}

			// The first row's height is clipped to the space left above maxItemHeight.
			r.Height = Math.Min(itemHeight, maxItemHeight - r.Y);

			// With HidePartial, the whole collection is skipped if its first row, ignoring its
			// trailing gap, would not fit.
			if ((this.style & LegendBoxStyles.HidePartial) != 0 && r.Y + itemHeight - this.rowGap > maxItemHeight)
			{
				return result;
			}

			DrawText drawText = new DrawText(textColor, textAlign, lineAlign, textStyle);
			DrawText hotText = new DrawText(textColor, StringAlignment.Near, StringAlignment.Near);
			pli.m_flags |= PaintMarkFlags.NoHighlightAttr;
			IGraphicsEx gx = pli.m_gx;

			string keyText;
			string text;
			ILegendBoxItem legendBoxItem;
			int legendItemIndex;

			while (items.NextItem(pli, false, out keyText, out text, out legendBoxItem, out legendItemIndex))
			{
				// Items without text are skipped without using a cell; GetLegendItemsCount skips
				// them the same way, so counts stay aligned.
				if (string.IsNullOrEmpty(text))
				{
					continue;
				}

				if (r.Y > rect.Bottom)
				{
					break;
				}

				Color color = textColor;

				if (this.itemAttr != null)
				{
					LegendItemAttributes additionalAttr = this.itemAttr.Lookup((ILegendBoxItemCollection)items, legendItemIndex);

					// Items hidden by their own attribute use no cell, matching the decrement in
					// GetLegendItemsCount.
					if (additionalAttr != null)
					{
						if (!additionalAttr.Visible)
						{
							continue;
						}

						LookupAttrColorFont(additionalAttr, ref color, ref itemFont);
					}
				}

				// Left-to-right text width leaves out the marker column: itemWidth 80, markWidth
				// 20, 200 px to the right edge gives 61.
				if (textAlign != StringAlignment.Far)
				{
					r.Width = Math.Min(itemWidth - this.markWidth, rect.Right - r.X) + 1;
				}
				else
				{
					r.Width = Math.Min(itemWidth, rect.Right - r.X) - this.markWidth + 1;
				}

				if (pli.m_highlightState == HighlightState.Dimmed)
				{
					color = pli.DimmedColor(color);
				}

				// Detection mode measures the text and fills its aligned box with the detector
				// brush, so a hit can be tested without real drawing.
				if (!pli.m_bDetecting)
				{
					drawText.DrawString(gx, itemFont, text, ref r, color);
				}
				else
				{
					Size size = gx.MeasureString(text, itemFont).ToSize();
					Rectangle rectFill = ChartUtil.AlignRectangle(ref r, ref size, textAlign, lineAlign, false, textAlign == StringAlignment.Far);
					gx.FillRectangle(pli.m_brushFill, rectFill);
				}

				// Key legends replace the marker with a text key, with the colon placed on the
				// side that faces the item text.
				if (items.HasKeyLegends)
				{
					if (textAlign != StringAlignment.Far)
					{
						keyText += ":";
					}
					else
					{
						keyText = ":" + keyText;
					}

					if (textAlign != StringAlignment.Far)
					{
						// Left-to-right, the key sits in the marker column before the text, inset
						// by a quarter character.
						rectText.X = r.Left - this.markWidth + this.charWidth / 4;
						rectText.Width = Math.Min(this.markWidth, rect.Right - rectText.X) - 1;
					}
					else
					{
						rectText.X = r.Right + this.charWidth;
						rectText.Width = Math.Min(this.markWidth, rect.Right - rectText.X) - 1 - this.charWidth / 4;
					}

					if (!pli.m_bDetecting)
					{
						hotText.DrawString(gx, itemFont, keyText, ref rectText, color);
					}
					else
					{
						Size size = gx.MeasureString(keyText, itemFont).ToSize();
						Rectangle rectFill = ChartUtil.AlignRectangle(ref rectText, ref size, StringAlignment.Near, StringAlignment.Near, false, textAlign == StringAlignment.Far);
						gx.FillRectangle(pli.m_brushFill, rectFill);
					}
				}
				else if ((this.style & LegendBoxStyles.NoColor) == 0)
				{
					// Left-to-right, the marker is centred in the column before the text: r.X 100,
					// markWidth 28, charWidth 8 gives 100−16=84.
					int markX;

					if (textAlign != StringAlignment.Far)
					{
						markX = r.X - (this.markWidth + this.charWidth / 2) / 2;
					}
					else
					{
						markX = Math.Max(r.Right + this.charWidth, rect.X) + this.markerSize - this.charWidth / 4;
					}

					int markY = r.Y + this.markerSize;

					// The collection decides whether a line is drawn along with the marker.
					pli.DrawMark(markX, markY, this.markerSize, markHeight, items.DrawLine(pli));
				}

				// A font derived for one item is disposed right away, and the collection font is
				// restored for the next item.
				if (itemFont != baseFont)
				{
					itemFont.Dispose();
					itemFont = baseFont;
				}

				if (pli.m_bDetecting && pli.DetectCheck())
				{
					result = true;
					break;
				}

				// Moves one cell right; after columnCount cells it wraps to the first column of
				// the next row.
				column++;

				if (column < this.columnCount)
				{
					r.X += itemWidth;
					continue;
				}

				r.X = rect.X;

				if (textAlign != StringAlignment.Far)
				{
					r.X += this.markWidth;
				}

				r.Y += itemHeight;

				// With HidePartial, a row whose bottom, less the gap, would pass the clip edge
				// ends drawing.
				if ((this.style & LegendBoxStyles.HidePartial) != 0 && r.Bottom - this.rowGap > maxItemHeight)
				{
					break;
				}

				r.Height = Math.Min(itemHeight, maxItemHeight - r.Y);
				rectText.Y = r.Y;
				rectText.Height = r.Height;
				column = 0;
				row++;

				// Once rowCount rows are filled, the remaining items are not drawn.
				if (row >= this.rowCount)
				{
					break;
				}
			}

			// AfterLoop, EndPaint and the DrawText disposals run only on loop exits; the early
			// HidePartial return above skips them.
			items.AfterLoop(pli);
			pli.EndPaint();
			drawText.Dispose();
			hotText.Dispose();

			if (fontCreated)
			{
				baseFont.Dispose();
			}

			gx.CurrentObject = null;

			return result;
		}

		/// <summary>
		/// Overload for callers with no main rectangle; passes an empty one to UpdateScaleInfo.
		/// </summary>
		private void Calculate(IGraphicsEx dc, ref Rectangle rect, bool printing)
		{
			Rectangle rectMain = Rectangle.Empty;

			Calculate(dc, ref rect, printing, ref rectMain);
		}

		/// <summary>
		/// Clears Recalc before measuring. If no graphics is supplied it creates and later disposes
		/// its own, and an empty rect means the bar's DisplayRectangle. Without an ambient it
		/// returns with the flag still set, so it runs again later.
		/// </summary>
		private void Calculate(IGraphicsEx dc, ref Rectangle rect, bool printing, ref Rectangle rectMain)
		{
			if (this.ambient == null)
			{
				return;
			}

			this.ambient.UpdateScaleInfo(dc, printing, rectMain);

			ScaleInfoBase scaleInfo = this.ambient.ScaleInfo;

			this.updateFlags &= ~LegendDirtyFlags.Recalc;

			bool disposeGraphics = false;

			if (dc == null)
			{
				dc = CreateGraphics();
				disposeGraphics = true;
			}

			Rectangle bounds = rect.IsEmpty ? DisplayRectangle : rect;

			int marginX = scaleInfo.LogicalToPhysical(this.MarginX * 2);
			int marginY = scaleInfo.LogicalToPhysical(this.MarginY * 2);

			Size size = new Size(bounds.Width - marginX, bounds.Height - marginY);

			Font legendFont = Font;

			int iFontHeight = (int)dc.GetFontHeight(legendFont);

			// With font height 13, rowGap is 13 and maxHeight starts at 13; after the loop
			// maxHeight is the tallest text plus 13.
			this.rowGap =
				this.maxHeight =
					iFontHeight;

			this.markerSize = iFontHeight / 2;

			Size charSize = dc.MeasureString("o", legendFont).ToSize();

			this.charWidth = Math.Max(charSize.Width, 8);

			this.itemCount = 0;
			this.maxWidth = 0;
			this.markWidth = 0;

			foreach (ILegendItemCollection sc in GetLegendCollections())
			{
				CalcItemRowSpace(sc, dc, printing);
			}

			// Cells are widened by the marker column and heightened by the row gap only after
			// every collection has been measured.
			this.maxWidth += this.markWidth;
			this.maxHeight += this.rowGap;

			// Limited to the available size, unlike the BestSize path.
			CalcItemGridSize(this.Dock, ref size, out this.rowCount, out this.columnCount, true);

			if (disposeGraphics)
			{
				((IDisposable)dc).Dispose();
			}
		}

		/// <summary>
		/// Merges one collection into the running totals: item count, widest text, widest marker
		/// column and tallest text.
		/// </summary>
		private void CalcItemRowSpace(ILegendItemCollection sc, IGraphicsEx dc, bool printing)
		{
			int count = GetLegendItemsCount(sc);

			if (count == 0)
			{
				return;
			}

			Font legendFont = Font;

			bool alreadyScaled;
			Size keySize;
			// alreadyScaled tells whether the extents are already physical; when printing,
			// unscaled extents are converted.
			Size textSize = sc.GetTextExtent(dc, legendFont, out alreadyScaled, out keySize);

			int width = textSize.Width;
			int keyWidth = 0;

			if (sc.HasKeyLegends)
			{
				keyWidth = keySize.Width + this.charWidth;
			}

			if (printing && !alreadyScaled)
			{
				ScaleInfoBase scaleInfo = this.ambient.ScaleInfo;

				width = scaleInfo.LogicalToPhysical(width);
				keyWidth = scaleInfo.LogicalToPhysical(keyWidth);
			}

			// Horizontal bars add one character of spacing between columns.
			if (IsHorizontal)
			{
				width += this.charWidth;
			}

			int widthM;

			// The marker column holds either the key text or three marker sizes, plus half a
			// character: markerSize 6 and charWidth 8 give 22.
			if (sc.HasKeyLegends)
			{
				widthM = keyWidth;
			}
			else
			{
				widthM = this.markerSize * 3;
			}

			widthM += this.charWidth / 2;

			this.itemCount += count;
			this.maxWidth = Math.Max(this.maxWidth, width);
			this.markWidth = Math.Max(this.markWidth, widthM);
			this.maxHeight = Math.Max(this.maxHeight, textSize.Height);
		}

		/// <summary>
		/// Vertical docks fill columns top to bottom: 7 items, 3 rows fitting, 5 columns fitting
		/// gives 3 columns and 3 rows. Horizontal docks fill rows: 7 items, 4 columns fitting, 5
		/// rows fitting gives 2 rows and 4 columns.
		/// </summary>
		private void CalcItemGridSize(DockArea da, ref Size size, out int rows, out int columns, bool limitToSize)
		{
			if (this.itemCount == 0)
			{
				rows = columns = 0;
				return;
			}

			int availableHeight;

			// Without HidePartial the gap is added back because the last row needs none; with
			// HidePartial the margin is added and ExternalGap is taken off.
			if ((this.style & LegendBoxStyles.HidePartial) == 0)
			{
				availableHeight = size.Height + this.rowGap;
			}
			else
			{
				availableHeight = size.Height + this.cMarginY - ExternalGap;
			}

			int maxColumns = Math.Min(this.itemCount, size.Width / this.maxWidth);
			int maxRows = Math.Min(this.itemCount, availableHeight / this.maxHeight);

			if (ChartUtil.IsVerticalDock(da))
			{
				if (maxRows == 0)
				{
					rows = columns = 0;
					return;
				}

				columns = (this.itemCount + maxRows - 1) / maxRows;

				if (columns == 0)
				{
					rows = 0;
					return;
				}

				// If more columns are needed than fit, rows are capped; the grid then holds fewer
				// cells than items.
				if (columns > maxColumns)
				{
					rows = Math.Min(this.itemCount, maxRows);
				}
				else
				{
					rows = (this.itemCount + columns - 1) / columns;
				}
			}
			else
			{
				if (maxColumns == 0)
				{
					rows = columns = 0;
					return;
				}

				rows = (this.itemCount + maxColumns - 1) / maxColumns;

				if (rows == 0)
				{
					columns = 0;
					return;
				}

				if (rows > maxRows)
				{
					columns = Math.Min(this.itemCount, maxColumns);
				}
				else
				{
					columns = (this.itemCount + rows - 1) / rows;
				}
			}

			// Only Calculate limits the grid to what fits; BestSize asks for a grid that holds
			// every item.
			if (limitToSize)
			{
				rows = Math.Min(rows, maxRows);
				columns = Math.Min(columns, maxColumns);
			}

			// Forces one column where the result would be zero, except with HidePartial and no
			// Wordbreak.
			if (columns == 0
				&& ((this.style & LegendBoxStyles.Wordbreak) != 0
					|| (this.style & LegendBoxStyles.HidePartial) == 0))
			{
				columns = 1;
			}
		}

		/// <summary>
		/// The base cell is maxWidth × maxHeight, stretched to share the space across the docked
		/// axis, or both axes in Spread. For example, a horizontal dock with height 60 and 2 rows
		/// gives height max(26, 30)=30. Callers ensure rowCount and columnCount are nonzero.
		/// </summary>
		private void CalcItemSize(Rectangle r, out int itemWidth, out int itemHeight)
		{
			itemHeight = this.maxHeight;

			if (ChartUtil.IsHorizontalDock(this.Dock) || this.contentLayout == ContentLayout.Spread)
			{
				itemHeight = Math.Max(itemHeight, r.Height / this.rowCount);
			}

			itemWidth = this.maxWidth;

			if (ChartUtil.IsVerticalDock(this.Dock) || this.contentLayout == ContentLayout.Spread)
			{
				itemWidth = Math.Max(itemWidth, r.Width / this.columnCount);
			}
		}

		private bool IsRightToLeft
		{
			get
			{
				// Right-to-left comes from the ambient or from the RightAlign style.
				if (this.ambient.RightToLeft)
				{
					return true;
				}

				return (this.style & LegendBoxStyles.RightAlign) != 0;
			}
		}

		/// <summary>
		/// Keeps collections that are shown in the legend and not hidden by an attribute, sorted by
		/// the attribute comparer. Measuring, drawing and hit testing all use this order, so cell
		/// indexes map the same way everywhere.
		/// </summary>
		private ICollection GetLegendCollections()
		{
			ILegendItemCollection[] all = this.ambient.LegendBoxItems;
			ArrayList list = new ArrayList();

			for (int i = 0; i < all.Length; i++)
			{
				ILegendItemCollection items = all[i];

				if (!items.ShowInLegend)
				{
					continue;
				}

				bool show = true;

				if (this.itemAttr != null)
				{
					LegendItemAttributes attr = this.itemAttr.Lookup((ILegendBoxItemCollection)items);

					if (attr != null && !attr.Visible)
					{
						show = false;
					}
				}

				if (show)
				{
					list.Add(items);
				}
			}

			if (this.itemAttr != null)
			{
				list.Sort(this.itemAttr.GetComparer());
			}

			return list;
		}

		/// <summary>
		/// Starts from CountVisible and takes off each labelled item that an attribute hides; empty
		/// labels are not counted against it.
		/// </summary>
		private int GetLegendItemsCount(ILegendItemCollection items)
		{
			int count = items.CountVisible();

			if (this.itemAttr != null)
			{
				ILabelCollection labels = items.Labels;

				if (labels != null)
				{
					for (int c = 0; c < labels.Count; c++)
					{
						if (string.IsNullOrEmpty(labels[c]))
						{
							continue;
						}

						LegendItemAttributes attr = this.itemAttr.Lookup((ILegendBoxItemCollection)items, c);

						if (attr != null && !attr.Visible)
						{
							count--;
						}
					}
				}
			}

            return count;
        }

		/// <summary>
		/// An empty attribute color keeps the current color. A set font style builds a new Font
		/// from the current one, and the caller must dispose it.
		/// </summary>
		private static void LookupAttrColorFont(LegendItemAttributes attr,
			ref Color textColor, ref Font font)
		{
			Color color = attr.TextColor;

			if (!color.IsEmpty)
			{
				textColor = attr.TextColor;
			}

			if (attr.FontStyle != NoFontStyle)
			{
				font = new Font(font, attr.FontStyle);
			}
		}

		/// <summary>
		/// Column and row come from the cell size, giving cell index i = row × columnCount +
		/// column. With 3 columns, row 1 and column 2 give 5; with collections of 4 and 6 items,
		/// this lands in the second collection with i = 1. The enumeration is then replayed,
		/// skipping the same items PaintItems skips, until i reaches 0.
		/// </summary>
		private bool ItemIndexFromPoint(Point p, out ILegendItemCollection itemsPassed,
            out ILegendBoxItem itemPassed, out int resultIndex)
		{
			itemsPassed = null;
			itemPassed = null;
			resultIndex = -1;

			if (this.rowCount == 0 || this.columnCount == 0)
			{
				return false;
			}

			if (!visibleRectangle.Contains(p))
			{
				return false;
			}

			int cx;
			int cy;

			CalcItemSize(visibleRectangle, out cx, out cy);

			int column = 0;

			// With a single column or row, the index on that axis stays 0 wherever the point is.
			if (this.columnCount > 1)
			{
				column = (p.X - visibleRectangle.Left) / cx;
			}

			int row = 0;

			if (this.rowCount > 1)
			{
				row = (p.Y - visibleRectangle.Top) / cy;
			}

			int i = row * this.columnCount + column;

			foreach (ILegendItemCollection items in GetLegendCollections())
			{
				int count = GetLegendItemsCount(items);

				if (count > i)
				{
					itemsPassed = items;
					break;
				}

				i -= count;
			}

			if (itemsPassed == null)
			{
				return false;
			}

			bool inverted = false;

			if (this.itemAttr != null)
			{
				LegendItemAttributes attr = this.itemAttr.Lookup((ILegendBoxItemCollection)itemsPassed);

				if (attr != null)
				{
					inverted = attr.Inverted;
				}
			}

			// A detection-mode detector on null Graphics lets the collection enumerate its items
			// without painting.
			MarkHitDetector pli = new MarkHitDetector(ambient as Chart, new GraphicsEx((Graphics)null));

			pli.m_bDetecting = true;
			pli.SetHighlight(false);

			bool drawMarks = false;

			itemsPassed.BeforeLoop(pli, inverted, true, ref drawMarks);

			string keyText;
			string text;
			ILegendBoxItem legendBoxItem;
			int legendItemIndex;

			while (itemsPassed.NextItem(pli, false, out keyText, out text, out legendBoxItem, out legendItemIndex))
			{
				if (text == null || text.Length == 0)
				{
					continue;
				}

				if (this.itemAttr != null)
				{
					LegendItemAttributes additionalAttr = this.itemAttr.Lookup((ILegendBoxItemCollection)itemsPassed, legendItemIndex);

					if (additionalAttr != null && !additionalAttr.Visible)
					{
						continue;
					}
				}

				if (i == 0)
				{
					break;
				}

				i--;
			}

			// The result is the index the collection reported for the item, not the cell number.
			resultIndex = legendItemIndex;
			itemsPassed.AfterLoop(pli);
			itemPassed = legendBoxItem;
			pli.EndPaint();

			return true;
		}

		/// <summary>
		/// Defaults match the values the constructor assigns.
		/// </summary>
		protected override DockBorder DefaultDockBorder
		{
			get
			{
				return DockBorder.Top;
			}
		}

		protected override DockArea DefaultDock
		{
			get
			{
				return DockArea.Bottom;
			}
		}

		protected override bool DefaultVisible
		{
			get { return true; }
		}

		public override string ToString()
		{
			return "Legend Box";
		}

        [NotifyParentProperty(true)]
        public Color TextColor
        {
			// AmbientColor resolves through the ambient; ShouldSerializeTextColor persists the
			// color only when it was set on this bar.
			get { return this.textColor.Get(ambient); }
            set 
			{
				this.textColor.Set(value);
				this.Repaint();
			}
        }

		[Browsable(false)]
		public Font Font
		{
			get
			{
				return this.font.Get(ambient);
			}
			set
			{
				this.font.Set(value);
				// Font changes alter every measurement, so the frame layout is recalculated.
				this.RecalcFrameLayout(true);
			}
		}

		/// <summary>
		/// Legend flag property.
		/// </summary>
		[
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
			Browsable(false)
		]
		public LegendBoxStyles Style
		{
			get
			{
				return this.style;
			}
			set 
			{
				// Repaints but leaves updateFlags unchanged.
				this.style = value;
				Repaint();
			}
		}

		/// <summary>
		/// Legend's layout alignment.
		/// </summary>
		[
		DefaultValue(ContentLayout.Center),
		SfxDescription("LegendBox.ContentLayout"),
		NotifyParentProperty(true)
		]
		public ContentLayout ContentLayout
		{
			get
			{
				return this.contentLayout;
			}
			set
			{
				// Spread turns Compact off and the other layouts turn it on, then the layout is
				// marked for recalculation.
				this.contentLayout = value;
				this.Compact = !(this.contentLayout == ContentLayout.Spread);
				this.updateFlags |= LegendDirtyFlags.Recalc;
				this.Repaint();
			}
		}

		[DefaultValue(true),
		SfxDescription("LegendBox.PlotAreaOnly"),
		NotifyParentProperty(true)]
		public new bool PlotAreaOnly
		{
			get
			{
				return base.PlotAreaOnly;
			}
			set
			{
				base.PlotAreaOnly = value;
			}
		}

		[
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
			Browsable(false)
		]
		public int MarginX
		{
			get
			{
				return cMarginX;
			}
			set
			{
				cMarginX = value;
				// Margins change the bar size, so the frame layout is recalculated.
				RecalcFrameLayout(true);
			}
		}

		[
		 Browsable(false),
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public int MarginY
		{
			get
			{
				return cMarginY;
			}
			set
			{
				cMarginY = value;
				RecalcFrameLayout(true);
			}
		}

		[
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden),
			Browsable(false)
		]
		public HighlightLegendAttributes Highlight
		{
			get
			{
				return this.highlighted;
			}
		}

		[
		 Browsable(false),
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public CustomLegendItemCollection CustomItems
		{
			get
			{
				// Created on first access; from then on ShouldSerializeCustomItems reports true.
				if (this.customItems == null)
				{
					this.customItems = new CustomLegendItemCollection(ambient);
				}

				return this.customItems;
			}
		}

		[
		 Browsable(false),
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public LegendItemAttributesCollection ItemAttributes
		{
			get
			{
				// Created on first access; once it exists, visibility, ordering, color and font
				// lookups all consult it.
				if (this.itemAttr == null)
				{
					this.itemAttr = new LegendItemAttributesCollection(this.ambient);
				}

				return this.itemAttr;
			}
		}

		/// <summary>
		/// Content serialization makes the designer write out the titles themselves rather than the
		/// collection reference.
		/// </summary>
		[
		 DesignerSerializationVisibility(DesignerSerializationVisibility.Content),
		 Editor("DravoTec.Designer.CfxCollectionEditor,DravoTec.Designer, Version=7.0.2664.18405", typeof (UITypeEditor)),
		 NotifyParentProperty(true),
		 SfxDescription("LegendBox.Titles")
		]
		public new TitleCollection Titles
		{
			get
			{
				return base.Titles;
			}
		}

		/// <summary>
		/// Follows the ShouldSerialize naming pattern the designer uses; the font is persisted only
		/// when it was not taken from the ambient.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeFont()
        {
			return !this.font.IsFromAmbient;
        }

		[EditorBrowsable(EditorBrowsableState.Never)]
		public bool ShouldSerializeTextColor()
		{
			return !this.textColor.IsFromAmbient;
		}

		[EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerializeCustomItems()
        {
			// Persisted only once the collection has been created.
			return this.customItems != null;
        }
	}
}
