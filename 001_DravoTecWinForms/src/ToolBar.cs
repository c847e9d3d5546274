/*
 * Implements a dockable toolbar that shows a row or column of items, each bound to a command in a
 * shared command collection. Item lists arrive through IToolBar.Init, the indexer, Insert,
 * RemoveAt, Clear or deserialization, and each change runs RecalcLayout. RecalcLayout stores item
 * bounds relative to the bar, and PaintItems shifts them to screen space before handing each one
 * to the collection's painter. Mouse handlers keep the shared hotItem, pushedItem, toolTipItem and
 * hilite state, where -1 means no item, and fire the command on release. The command collection
 * must be assigned before layout, painting or Font run, because they dereference it.
 */
namespace DravoTec.WinForms
{
	using DravoTec.WinForms.Internal;
	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;

	[TypeConverter(typeof(ExpandableObjectConverter)), ToolboxItem(false)]
	public sealed class ToolBar: DockableBar, IDockableBarMouse, IToolBar, IPersistable, IHitTest, IEnumerable, IPainter, IHitTestElement, IToolTipProvider
	{
		/// <summary>
		/// Height handed back to the base bar from a ChangeDock event.
		/// </summary>
		const int DefaultHeight = 28;
		/// <summary>
		/// Supplies painter metrics, font, command lookup and PushCommand; OnCommandChange is
		/// subscribed whenever it is assigned or deserialized.
		/// </summary>
		private ICommandCollection commands;
		
		/// <summary>
		/// Items in display order; null means the toolbar has none. PaintItems skips any item whose
		/// bounds are empty.
		/// </summary>
		private ToolBarItem[] items;
		/// <summary>
		/// Bit set holding Hidden, Dirty, Vertical, TextOnly, InCommand and SyncSelectors.
		/// </summary>
		private ToolBarFlags toolBarFlags;
		
		/// <summary>
		/// Index of the hovered enabled item, or -1.
		/// </summary>
		private int hotItem;
		/// <summary>
		/// Index whose command text the tooltip shows; unlike hotItem, it is not cleared for
		/// disabled commands.
		/// </summary>
		private int toolTipItem;
		/// <summary>
		/// Index of the item pressed with the left button, or -1 when no press is in progress.
		/// </summary>
		private int pushedItem;
		private HiliteFlags hilite;
		/// <summary>
		/// Slot of the first item, as computed by the last complete layout; OnMouseMove uses its
		/// cross-axis band to decide whether the pointer is over the items.
		/// </summary>
		private System.Drawing.Rectangle layoutRect;
		/// <summary>
		/// Size of a space in the current font, measured only when some item needs text
		/// measurement; MeasureGdi uses half its width as the text gap.
		/// </summary>
		private System.Drawing.Size spaceSize;

		public ToolBar(): base(ElementColor.Button)
		{
			this.hotItem = -1;
			this.toolTipItem = -1;
			this.pushedItem = -1;
			// Hover tracking starts with no item selected, and the bar paints its own background
			// and shows a grabber.
			Flags |= BarFlags.PaintBackground | BarFlags.AdornmentGrabber | BarFlags.InteractiveOnly;
			Border = DockBorder.None;
			ZOrder = 10;
			AutoSize = true;
		}

		internal ToolBar(IFrameAmbient ambient): this()
		{
			((IRequiresFrameAmbient)this).SetAmbient(ambient);
		}

		public override string ToString() 
		{
			return "ToolBar";
		}

        /// <summary>
        /// Runs on the Init bar event, so a Hidden flag restored by deserialization takes effect
        /// once the bar is set up.
        /// </summary>
        void ApplyInitialVisibility()
		{
			if ((this.toolBarFlags & ToolBarFlags.Hidden) != 0)
				Visible = false;
		}

		void IPersistable.Serialize(bool bSave, IPersistBase persist)
		{
			// Base bar state is handled first; template persistence stops after it and skips the
			// toolbar's own state.
			Serialize(bSave, persist);
			if ((persist.Flags & PersistFlags.Template) != 0)
				return;
            this.toolBarFlags = (ToolBarFlags)persist.Serialize("Flags", this.toolBarFlags, default(ToolBarFlags));
            this.commands = (ICommandCollection)persist.Serialize("Commands", this.commands, null, default(ObjFlags));
			// Items are read or written only when the Dirty flag, just serialized above, is set,
			// so an unchanged toolbar keeps its current items.
			if ((this.toolBarFlags & ToolBarFlags.Dirty) != 0)
			{
				this.items = (ToolBarItem[])persist.Serialize("Items", this.items, null, ObjFlags.Initialize);
                // Loaded items get their back-reference to this toolbar restored.
                if (!bSave)
                    foreach(ToolBarItem item in this.items)
                        item.ToolBar = this;
			}
			if (!bSave)
			{
				// A stored InCommand bit would make OnMouseUp and OnMouseLeave ignore every later
				// event.
				this.toolBarFlags &= ~ToolBarFlags.InCommand;
				this.commands.CommandChange += new CommandEventHandler(OnCommandChange);
				RecalcLayout();
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
            // A toolbar with no items enumerates as empty rather than failing.
            if (this.items == null)
                return (new ToolBarItem[0]).GetEnumerator();
            else
			    return this.items.GetEnumerator();
		}

		IHitTestElement IHitTest.HitTest(int x, int y)
		{
			// The whole bar is a single hit element whatever the point; individual items are
			// resolved by HitTestItem.
			return this;
		}

		HitType IHitTestElement.HitType
		{
            get { return HitType.ToolBar; }
		}

		object IHitTestElement.ContextData
		{
            get { return null; }
		}

		/// <summary>
		/// Paints every laid-out item with one CommandPaint from MeasureGdi. An item that is both
		/// hot and pushed gets On and Pushed together, and gdi is disposed once after the loop.
		/// </summary>
		void PaintItems(IGraphicsEx gx, Rectangle screenRect)
		{
			if (this.items != null)
			{
				CommandPaint gdi;
				CommandPaintFlags cpf = MeasureGdi(out gdi);
				ICommandPaint icp = this.commands.Painter;
				icp.SyncSystem(false, CommandStyles.None);
				int index = 0;
				foreach (ToolBarItem tbi in this.items)
				{
					Rectangle itemRect = tbi.bounds;
					if (!itemRect.IsEmpty)
					{
						HiliteFlags hf = HiliteFlags.None;
						if (index == this.hotItem)
							hf |= HiliteFlags.On;
						if (index == this.pushedItem)
							hf |= HiliteFlags.Pushed;
						// Bounds are bar-relative, so they are moved by the bar's screen origin
						// before painting.
						itemRect.Offset(screenRect.Location);
						icp.Paint(this.commands, gx, ref itemRect, cpf, tbi.Command, hf, ref gdi, tbi.CommandIndex, 0);
					}
					index++;
				}
				gdi.Dispose();
			}
		}

		protected override bool PaintClient(PaintBar paint, ref PaintInfo paintInfo)
		{
			PaintItems(paintInfo.gx, paintInfo.rBar);
			return true;
		}

		/// <summary>
		/// ChangeDock records the orientation and returns DefaultHeight; every other event returns
		/// 0.
		/// </summary>
		protected override int OnBarEvent(BarEvent barEvent, object param)
		{
			switch (barEvent)
			{
				case BarEvent.Init:
					ApplyInitialVisibility();
					break;
				// Docking changes only the flag; ChangeClient then relays the items out on the new
				// axis.
				case BarEvent.ChangeDock:
                    if (IsHorizontal)
						this.toolBarFlags &= ~ToolBarFlags.Vertical;
					else
						this.toolBarFlags |= ToolBarFlags.Vertical;
					return DefaultHeight;
				case BarEvent.ChangeClient:
					RecalcLayout();
					break;
				// Chrome is repainted through the ambient only when one implementing IAmbient is
				// attached.
				case BarEvent.VisibleChanged:
					IAmbient ia = Ambient as IAmbient;
					if (ia != null)
						ia.Repaint(RepaintFlags.Chrome);
					break;
			}
			return 0;
		}

		bool IToolTipProvider.IsToolTipEnabled()
		{
			// Tooltips are turned off in text-only mode.
			return (toolBarFlags & ToolBarFlags.TextOnly) == 0;
		}

		string IToolTipProvider.GetToolTipText(System.Drawing.Point point)
		{
			// The point is ignored; the item comes from the last OnMouseMove, and separators (null
			// command) give no text.
			if (this.toolTipItem < 0)
				return null;
			ICommand cmd = this.items[this.toolTipItem].Command;
			if (cmd != null)
				return cmd.Text;
			return null;
		}

		/// <summary>
		/// Only sets SyncSelectors, which lets FindSelectorItem and OnCommandChange also match
		/// selector commands by subcommand ID.
		/// </summary>
		internal void RequestLayout()
		{
			toolBarFlags |= ToolBarFlags.SyncSelectors;
		}

		/// <summary>
		/// Virtual lists are left alone. Otherwise the selection moves to param, and a ChildImage
		/// command takes on the image of the command that list[param] names in the collection.
		/// </summary>
		internal void SelectSubCommand(ICommand pCommand, int param)
		{
			if ((pCommand.Style & CommandStyles.VirtualList) != 0)
				return;
			ISubCommandList list = pCommand.SubCommands;
			list.SelectedIndex = param;
			if ((pCommand.Style & CommandStyles.ChildImage) != 0)
				pCommand.ImageIndex = this.commands[list[param]].ImageIndex;
		}

		/// <summary>
		/// Builds one ToolBarItem per array entry and lays them out; unlike SetItems, this does not
		/// set Dirty.
		/// </summary>
		void IToolBar.Init(int[] items)
		{
			int count = items.Length;
			this.items = new ToolBarItem[count];
			for (int i = 0; i < count; i++)
			{
				this.items[i] = new ToolBarItem(this, items[i]);
			}
			RecalcLayout();
		}

		bool IToolBar.HasItems
		{
            get { return (this.items != null); }
		}

		ICommandCollection IToolBar.Commands 
		{
			get { return commands; }
			set 
			{
				commands = value;
				// Every assignment subscribes OnCommandChange on the new collection.
				commands.CommandChange += new CommandEventHandler(this.OnCommandChange);
			}
		}

		bool IToolBar.Dirty
		{
			// Decides whether Serialize reads and writes the item array.
			get { return ((toolBarFlags & ToolBarFlags.Dirty) != 0); }
			set 
			{
				if (value)
					toolBarFlags |= ToolBarFlags.Dirty;
				else
					toolBarFlags &= ~ToolBarFlags.Dirty;
			}
		}

		ICollection IToolBar.Items
		{
            // Returns the live array, which may be null.
            get { return this.items; }
		}

		private Font Font
		{
			get
			{
				// The collection's font takes priority; the ambient font is the fallback.
				Font font = this.commands.Font;
				if (font != null)
					return font;
				return Ambient.AmbientFont;
			}
		}

		/// <summary>
		/// Used by Clear, RemoveAt and Insert: marks the items for persistence, replaces them,
		/// relays them out and repaints. A null array is accepted because RecalcLayout returns
		/// early on it.
		/// </summary>
		private void SetItems(ToolBarItem[] pTools)
		{
			toolBarFlags |= ToolBarFlags.Dirty;
			this.items = pTools;
			RecalcLayout();
			Repaint();
		}

		void IPainter.Paint(IGraphicsEx gx, Rectangle clipRect)
		{
			DrawBar(gx, clipRect);
		}

		/// <summary>
		/// Fills gdi with brushes, font and text gap for the painter. The returned flags always
		/// include ComboEdit and Toolbar, plus Horz when the bar is not vertical.
		/// </summary>
		private CommandPaintFlags MeasureGdi(out CommandPaint gdi)
		{
			Color backColor = BackColor;
			Color darkColor;
			Color lightColor;
			ChartUtil.GetShadowColors(backColor, out darkColor, out lightColor);
			gdi = new CommandPaint();
			gdi.painterBack = this;
			gdi.brushBack = new SolidBrush(backColor);
			gdi.penSeparatorDark = null;
			gdi.penSeparatorLight = null;
			gdi.fontText = Font;
			// Stays 0 until RecalcLayout has measured text at least once.
			gdi.xGapText = this.spaceSize.Width / 2;
			gdi.brushText = SystemBrushes.ControlText;
			gdi.brushTextDisabled = new SolidBrush(SystemColors.GrayText);
			gdi.cmdStyle = CommandStyles.None;
			gdi.imageGap = 0;
			if ((this.toolBarFlags & ToolBarFlags.TextOnly) != 0)
				gdi.cmdStyle = gdi.cmdStyle | CommandStyles.ShowTextOnly;
			CommandPaintFlags cpf = CommandPaintFlags.ComboEdit | CommandPaintFlags.Toolbar;
			if ((this.toolBarFlags & ToolBarFlags.Vertical) == 0)
				cpf |= CommandPaintFlags.Horz;
			return cpf;
		}

		/// <summary>
		/// Turns rect into the first item slot of size SizeFull. The slot is centred across the
		/// bar's thickness and inset by the gap along it; for example, a horizontal bar 28 high
		/// with SizeFull 24x22 gets Y += (28 - 22) / 2 = 3 and X += SizeGap.Width.
		/// </summary>
		private void PositionFirstItem(ref Rectangle rect)
		{
			Size sizeFull = this.commands.Painter.SizeFull;
			Size sizeGap = this.commands.Painter.SizeGap;
			int offset;
			if ((this.toolBarFlags & ToolBarFlags.Vertical) != 0)
			{
				offset = (rect.Width - sizeFull.Width) / 2;
				rect.X += offset;
				rect.Y += sizeGap.Height;
			}
			else
			{
				offset = (rect.Height - sizeFull.Height) / 2;
				rect.X += sizeGap.Width;
				rect.Y += offset;
			}
			rect.Size = sizeFull;
		}

		/// <summary>
		/// Packs items along the main axis with a 1-pixel gap, each filling the slot's cross size.
		/// Separators (null command) take SeparatorGap, and image items take the slot length. Text
		/// items take measured width plus padding, and owner-drawn items take what OnMeasureItem
		/// reports. Selectors add SelectorBox unless the bar is text-only.
		/// </summary>
		private void RecalcLayout()
		{
			if (this.items == null || Ambient == null)
				return;
			this.layoutRect = DisplayRectangle;
			// A zero-size display area leaves the previous bounds untouched.
			if (this.layoutRect.Width == 0 || this.layoutRect.Height == 0)
				return;
			// layoutRect keeps the first slot for OnMouseMove's band test.
			PositionFirstItem(ref this.layoutRect);
			Rectangle rect = this.layoutRect;
			Size textSize = new Size(0, 0);
			Graphics g = null;
			int separatorGap = this.commands.Painter.SeparatorGap;
			int selectorBox = this.commands.Painter.SelectorBox;
			bool textOnly = (this.toolBarFlags & ToolBarFlags.TextOnly) != 0;
			Font font = null;
			int textPadding = 0;
			foreach (ToolBarItem item in this.items)
			{
				ICommand cmd = item.Command;
				bool vertical = (this.toolBarFlags & ToolBarFlags.Vertical) != 0;
				int size;
				if (cmd == null)
				{
					size = separatorGap;
				}
				else
				{
					int imageIndex = cmd.ImageIndex;
					if (textOnly)
						imageIndex = -1;
					// In text-only mode the image index is forced to -1, so only PreferImage still
					// gives an item a full image slot, and a ShowTextOnly command style always
					// forces text.
					if ((imageIndex != -1 || (cmd.Style & CommandStyles.PreferImage) != 0) && (cmd.Style & CommandStyles.ShowTextOnly) == 0)
					{
						size = vertical ? rect.Height : rect.Width;
					}
					else
					{
						// The Graphics is created once, lazily, only when some item needs text
						// measurement, and is disposed after the loop.
						if (g == null)
						{
							g = CreateGraphics().Graphics;
							font = Font;
							this.spaceSize = g.MeasureString(" ", font).ToSize();
							textPadding = g.MeasureString("W", font).ToSize().Width;
							// Padding is the full width of "W" when text-only and half of it
							// otherwise; if "W" is 12 wide and "Open" is 30, the item is 36 wide
							// with images shown.
							if (!textOnly)
								textPadding /= 2;
						}
						if ((cmd.Style & CommandStyles.OwnerDraw) == 0)
						{
							textSize = g.MeasureString(cmd.Text, font).ToSize();
							size = textSize.Width + textPadding;
						}
						else
						{
							int id = cmd.ID;
							// A ChildImage command is measured as its currently selected
							// subcommand.
							if ((cmd.Style & CommandStyles.ChildImage) != 0)
								id = cmd.SubCommands[cmd.SubCommands.SelectedIndex];
							MeasureItemCmdEventArgs args = new MeasureItemCmdEventArgs(g, font, id, 0);
							this.commands.OnMeasureItem(args);
							size = vertical ? args.ItemHeight : args.ItemWidth;
						}
					}
					if ((cmd.Style & CommandStyles.Selector) != 0 && !textOnly)
						size += selectorBox;
				}
				// For example, a horizontal slot at X 4 with width 22 gives the first image item X
				// 4 to 26 exclusive, and the next item starts at 27.
				if (vertical)
				{
					item.bounds = new Rectangle(rect.X, rect.Y, rect.Width, size);
					rect.Y = item.bounds.Bottom + 1;
				}
				else
				{
					item.bounds = new Rectangle(rect.X, rect.Y, size, rect.Height);
					rect.X = item.bounds.Right + 1;
				}
			}
			if (g != null)
				g.Dispose();
		}

		/// <summary>
		/// Fills count entries from start with items built with -1.
		/// </summary>
		private void InitEmptyItems(ToolBarItem[] tools, int start, int count)
		{
			for (int i = 0; i < count; i++, start++)
				tools[start] = new ToolBarItem(this, -1);
		}

		/// <summary>
		/// Inflated by one pixel so the item's edges are redrawn too; index must be in range.
		/// </summary>
		private void InvalidateItem(int index)
		{
			Rectangle rect = this.items[index].bounds;
			rect.Inflate(1, 1);
			Repaint(rect);
		}

		/// <summary>
		/// Returns the first item whose command index equals commandIndex, skipping entries with
		/// -1. With SyncSelectors set, it also accepts the first selector item whose subcommand
		/// list contains id, and returns that position in subIndex. Without SyncSelectors, id is
		/// ignored and subIndex stays -1.
		/// </summary>
		private int FindSelectorItem(int commandIndex, int id, out int subIndex)
		{
			subIndex = -1;
            if (this.items == null)
				return -1;
            int count = this.items.Length;
            bool syncSelectors = (toolBarFlags & ToolBarFlags.SyncSelectors) != 0;
			if (!syncSelectors)
				id = -1;
            for (int index = 0; index < count; index++)
            {
                int cmdIndex = this.items[index].CommandIndex;
				if (cmdIndex == -1)
					continue;
				if (cmdIndex == commandIndex)
					return index;
				if (!syncSelectors)
					continue;
                ICommand cmd = this.commands.GetCommandFromIndex(cmdIndex);
                if ((cmd.Style & CommandStyles.Selector) != 0)
                {
                    ISubCommandList list = cmd.SubCommands;
                    int nIndex = list.IndexOf(id);
                    if (nIndex != -1)
                    {
                        subIndex = nIndex;
                        return index;
                    }
                }
            }
			return -1;
		}

		/// <summary>
		/// Needs items non-null. With no hot item it scans every item. Otherwise it walks from the
		/// hot item toward the pointer along the main axis, relying on RecalcLayout's ordering. The
		/// walk gives up once the pointer lies in a gap, as at X 26 between items spanning 4 to 26
		/// and 27 onward.
		/// </summary>
		private int HitTestItem(int x, int y)
		{
			int count = this.items.Length;
			bool vertical = (this.toolBarFlags & ToolBarFlags.Vertical) != 0;
			int pos = vertical ? y : x;
			int i;
			ToolBarItem item;
			if (this.hotItem == -1)
			{
				for (i = 0; i < count; i++)
				{
					if (this.items[i].bounds.Contains(x, y))
						return i;
				}
				return -1;
			}
			i = this.hotItem;
			item = this.items[i];
			if (item.bounds.Contains(x, y))
				return i;
			bool backward = vertical ? (pos < item.bounds.Top) : (pos < item.bounds.Left);
			while (true)
			{
				if (backward)
				{
					if (--i < 0)
						return -1;
				}
				else
				{
					if (++i >= count)
						return -1;
				}
				item = this.items[i];
				if (item.bounds.Contains(x, y))
					return i;
				if (backward)
				{
					if (pos >= (vertical ? item.bounds.Bottom : item.bounds.Right))
						return -1;
				}
				else
				{
					if (pos < (vertical ? item.bounds.Top : item.bounds.Left))
						return -1;
				}
			}
		}

		/// <summary>
		/// Receives the previous hot index and flags, and repaints both the old and the current hot
		/// item when either changed.
		/// </summary>
		private void UpdateHilite(int toolHit, HiliteFlags flags)
		{
			if ((this.hotItem != toolHit) || (this.hilite != flags))
			{
				if (toolHit != -1)	
					InvalidateItem(toolHit);
				if (this.hotItem != -1)
					InvalidateItem(this.hotItem);
			}
		}

		bool IDockableBarMouse.OnMouseMove(MouseEventArgs e)
		{
			int x = e.X;
			int y = e.Y;
			System.Drawing.Rectangle rClient = DisplayRectangle;

			// Outside the display area, moves are ignored unless an item is pressed, so a press
			// keeps tracking while the pointer is away.
			if ((this.pushedItem == -1) && !rClient.Contains(x, y))
				return false;
			if (this.items == null)
				return false;

			bool bIn;
			// bIn tests only the cross axis, meaning whether the pointer is within the band the
			// items occupy.
			if ((this.toolBarFlags & ToolBarFlags.Vertical) != 0)
				bIn = (x >= this.layoutRect.Left) && (x < this.layoutRect.Right);
			else
				bIn = (y >= this.layoutRect.Top) && (y < this.layoutRect.Bottom);

			int iToolOld = this.hotItem;
			HiliteFlags ufOld = this.hilite;
			this.hilite = HiliteFlags.On;

			// Off the band, the pushed item, or none, stays hot.
			if (!bIn)
			{
				this.hotItem = this.pushedItem;
			}
			else if (this.pushedItem != -1)
			{
				ToolBarItem item = this.items[this.pushedItem];
				// While pressing, the item shows pushed only while the pointer is back over it,
				// and it stays hot either way.
				if (item.bounds.Contains(x, y))
					this.hilite |= HiliteFlags.Pushed;
				this.hotItem = this.pushedItem;
			}
			else
			{
				this.hotItem = HitTestItem(x, y);
			}

			// The tooltip is taken before the disabled check, so disabled commands still show
			// their text.
			this.toolTipItem = this.hotItem;
			if ((this.hotItem != -1) && (this.hotItem != this.pushedItem))
			{
				ICommand cmd = this.items[this.hotItem].Command;
				if ((cmd != null) && !cmd.Enabled)
					this.hotItem = -1;
			}

			UpdateHilite(iToolOld, ufOld);
			return true;
		}

		/// <summary>
		/// Only a left press inside the display area on an enabled hot item starts a press; that
		/// item becomes pushed and is redrawn pressed.
		/// </summary>
		bool IDockableBarMouse.OnMouseDown(MouseEventArgs e)
		{
			if (!DisplayRectangle.Contains(e.X, e.Y))
				return false;

			if (e.Button != MouseButtons.Left)
				return false;

			if (this.hotItem == -1)
				return false;

			this.pushedItem = this.hotItem;
			this.hilite = HiliteFlags.On | HiliteFlags.Pushed;
			InvalidateItem(this.hotItem);
			return true;
		}

		/// <summary>
		/// The command fires only if the release happens while the pushed item is still shown
		/// pressed. Either way both indices are reset afterwards.
		/// </summary>
		bool IDockableBarMouse.OnMouseUp(MouseEventArgs e)
		{
			if ((toolBarFlags & ToolBarFlags.InCommand) != 0)
				return false;
			if (this.pushedItem == -1)
				return false;

			if (((this.hilite & HiliteFlags.Pushed) != 0) && (this.hotItem != -1))
			{
				CommandMenuFlags cmf = 0;
				ToolBarItem tbi = this.items[this.hotItem];
				// InCommand stays set during PushCommand, so mouse-up and mouse-leave events
				// raised meanwhile are ignored.
				toolBarFlags |= ToolBarFlags.InCommand;
                if ((toolBarFlags & ToolBarFlags.TextOnly) != 0)
                    cmf |= CommandMenuFlags.TopMenu;
                // Text-only bars pass TopMenu, and the item's bottom-left corner is handed over as
                // the point.
                commands.PushCommand(Control, tbi.CommandIndex, tbi.Command, new System.Drawing.Point(tbi.bounds.Left, tbi.bounds.Bottom), null, cmf);
                InvalidateItem(this.hotItem);
                toolBarFlags &= ~ToolBarFlags.InCommand;
			}
			else if (this.hotItem != -1)
			{
				InvalidateItem(this.hotItem);
			}
			this.pushedItem = -1;
			this.hotItem = -1;
			return true;
		}

		void IDockableBarMouse.OnMouseLeave()
		{
			// A leave during command execution keeps the hot item as it is.
			if ((toolBarFlags & ToolBarFlags.InCommand) != 0)
				return;
			if (this.hotItem != -1)
			{
				InvalidateItem(this.hotItem);
				this.hotItem = -1;
			}
		}

		void IDockableBarMouse.OnMouseEnter()
		{ }

		void IDockableBarMouse.OnMouseHover()
		{ }

		void IDockableBarMouse.OnCancel()
		{ }

		/// <summary>
		/// Repaints after collection changes. nID -1 repaints the whole bar. Changes raised by this
		/// toolbar are skipped unless SyncSelectors is set, in which case the matching selector
		/// moves to the new subcommand. An own change that matches no selector returns early,
		/// skipping the second item too.
		/// </summary>
		private void OnCommandChange(object s, CommandsEventArgs e)
		{
			if (this.IgnoreLayout != 0)
				return;
			if (e.nID == -1)
			{
				Repaint();
				return;
			}
			bool syncSelectors = (this.toolBarFlags & ToolBarFlags.SyncSelectors) != 0;
			bool ownChange = (this as object == e.control);
			if (!ownChange || syncSelectors)
			{
				int subIndex;
				int itemIndex = FindSelectorItem(e.nPos, e.nID, out subIndex);
				if (itemIndex != -1)
				{
					if (syncSelectors)
					{
						ICommand cmd = this.items[itemIndex].Command;
						if (((cmd.Style & CommandStyles.Selector) != 0) && (subIndex >= 0))
							SelectSubCommand(cmd, subIndex);
						else if (ownChange)
							return;
					}
					InvalidateItem(itemIndex);
				}
			}
			// A change can name a second command, such as the previously selected one, whose item
			// is also redrawn.
			if (e.nID2 != -1)
			{
				int secondSubIndex;
				int secondItemIndex = FindSelectorItem(e.nPos2, e.nID2, out secondSubIndex);
				if (secondItemIndex != -1)
					InvalidateItem(secondItemIndex);
			}
		}

		#region Overrides
		protected override DockBorder DefaultDockBorder 
		{ 
			get { return DockBorder.None; } 
		}

		protected override DockArea DefaultDock 
		{ 
			get { return DockArea.Top; } 
		}
		#endregion Overrides

		#region public properties
		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Length
		{
			get { return items.Length; }
		}

		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool ShowImages
		{
			// ShowImages is the inverse of TextOnly; the setter changes only the flag, and layout
			// and paint pick it up the next time they run.
			get {return (toolBarFlags & ToolBarFlags.TextOnly)==0;}
			set
			{
				if(value)
					toolBarFlags &= ~ToolBarFlags.TextOnly;
				else
					toolBarFlags|=ToolBarFlags.TextOnly;
			}
		}

		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        ///
        /// <summary>
        /// Read/write indexer property to get/set individual Command items in the ToolBar collection by index.
        /// </summary>
        ///
        /// <param name="n">Zero-based index of Command to read or write.</param>
        ///
        public ToolBarItem this[int n]
        {
            get
            {
                return items[n];
            }

            // The setter attaches the item, relays out without repainting, and marks Dirty so the
            // new set is persisted.
            set
            {
                items[n] = value;
                value.ToolBar = this;
                RecalcLayout();
                toolBarFlags |= ToolBarFlags.Dirty;
            }
        }

		[Browsable(false),DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        ///
        /// <summary>
        /// Read-only property gives access to the command collection that controls what displays in the ToolBar.
        /// </summary>
        ///
		public CommandCollection Commands
		{
            get
            {
                // Yields null when the collection is some other ICommandCollection implementation.
                return commands as CommandCollection;
            }
		}

		public void Clear()
		{
			// Leaves items null and Dirty set.
			SetItems(null);
		}

		#region public members

		///<summary>Removes a range of the Toolbar. The removed range may include images.</summary>
        ///<param name="position">The index of the start of the range.</param>
        ///<param name="count">The number of elements to remove from the Toolbar.</param>
		public void RemoveAt(int position, int count)
		{
			// A position past the end does nothing, and count is clipped to the end; for example,
			// 5 items, position 3, count 4 gives eridx 5, removes 2 and keeps 3.
			int eridx;
			int number = items.Length;
			if (position >= number) 
				return;
			else if (position + count <= number) 
			{
				eridx = position + count;
			} 
			else
				eridx = number;
			
			count = eridx - position;

			ToolBarItem[] newtools = new ToolBarItem[number - count];
			Array.Copy(items, 0, newtools, 0, position);
			Array.Copy(items, eridx, newtools, position, number - eridx);
			SetItems(newtools);
		}

		///<summary>Removes an item at the given index from the Toolbar collection.</summary>
        ///<param name="position">The index of the element to remove.</param>
		public void RemoveAt(int position)
		{
			RemoveAt(position, 1);
		}

		/// <summary>
		/// Inserts an item into the Toolbar at the specified index.
		/// </summary>
		/// <param name="position">The zero-based index at which <paramref name="item"></paramref> should be inserted.</param>
		/// <param name="item">The item to insert.</param>
		public void Insert(int position, ToolBarItem item)
		{
			item.ToolBar = this;

			// On an empty toolbar the array is padded up to position with items built with -1; for
			// example, position 2 gives two padding entries and then the item.
			if (items == null)
			{
				items = new ToolBarItem[position + 1];
				InitEmptyItems(items, 0, position + 1);
				items[position] = item;
				SetItems(items);
				return;
			}

			int count = items.Length;
			// Positions past the end append the item.
			position = System.Math.Min(position, count);
			ToolBarItem[] newtools = new ToolBarItem[count + 1];
			Array.Copy(items, 0, newtools, 0, position);
			if (position < count)
			{
				Array.Copy(items, position, newtools, position + 1, count - position);
			}
			newtools[position] = item;
			item.ToolBar = this;
			SetItems(newtools);
		}

		///<summary>Returns index of the first item with the Command Id given.</summary>
		///<param name="id">The index of the first item with corresponding Command Id.</param>
		///<returns>Returns the index of the first matching item or -1 if no item was found.</returns>
		public int FindCommand(CommandId id)
		{
			return FindCommand((int)id);
		}
		
		///<summary>Returns index of the first item with the Command Id given.</summary>
		///<param name="id">The index of the first item with corresponding Command Id.</param>
		///<returns>Returns the index of the first matching item or -1 if no item was found.</returns>
		public int FindCommand(int id)
		{
			if (items != null)
			{
				int i = 0;
				foreach (ToolBarItem tbi in items)
				{
					if (tbi.CommandId == id)
						return i;
					i++;
				}
			}
			return -1;
		}
		#endregion public members
		#endregion public properties
	}
}
