/*
 * Provides two ways to let the user pick a command through a popup: a combo-like control and
 * owner-drawn menu items. CommandDropDown paints one command as a combo edit field. A press pushes
 * that command's popup below the control, and a pick records the chosen ID and raises
 * SelectionChanged. CommandMenuItem.BuildMenu fills a menu with one item per sub-command, in a
 * single run or in a grid. Each item recursively builds its own submenu when its command has
 * sub-commands. Items draw and measure through the painter of their shared CommandEntry, and a
 * click goes either to the collection's PushCommand or to the entry's primary handler.
 */
namespace DravoTec.WinForms
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using DravoTec.WinForms.Internal;

	internal sealed class CommandDropDown : System.Windows.Forms.Control
	{
		ICommandCollection	commands;
		/// <summary>
		/// Stack depth from the constructor; it is passed to the painter and returned by
		/// ItemNumber.
		/// </summary>
		int			nSubmenu;
		ICommand	cmd;
		int			nCommandID;
		bool		popup;
		internal event EventHandler	SelectionChanged;
		int			nPushID;

		public CommandDropDown(ICommandCollection commands, int nItem, int nStackDepth)
		{
			this.commands = commands;
			cmd = commands.GetCommandFromIndex(nItem);
			nCommandID = nItem;
			// -1 means nothing has been picked yet; SelectedId returns this until OnClick stores a
			// real ID.
			nPushID = -1;
			nSubmenu = nStackDepth;
		}

		private void	OnDraw(Graphics graphics)
		{
			HiliteFlags		hilite;
			CommandPaint	paint;
			Rectangle		rect;

			rect = ChartUtil.AdjustRect(graphics, this.ClientRectangle, this.Enabled);
			hilite = this.Focused ? HiliteFlags.On : HiliteFlags.Off;
			paint = new CommandPaint();

			paint.brushBack = this.Enabled ? SystemBrushes.Window : SystemBrushes.Control;
			// Shrinks the area by one pixel on the right and then one on each side, keeping the
			// paint inside the border.
			rect.Width -= 1;
			rect.Inflate(-1, -1);
			IGraphicsEx gx = new GraphicsEx(graphics);
			commands.Painter.Paint(commands, gx, ref rect, CommandPaintFlags.NoSelector | CommandPaintFlags.NoListSel | CommandPaintFlags.ComboEdit | CommandPaintFlags.Combo, cmd, hilite, ref paint, nPushID, nSubmenu);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			this.OnDraw(e.Graphics);
		}

		/// <summary>
		/// Callback given to PushCommand. It clears popup so the next press opens the list again,
		/// repaints with the new pick, then notifies listeners.
		/// </summary>
		private void OnClick(object sender, CommandsEventArgs e)
		{
			nPushID = e.nID;
			popup = false;
			this.Refresh();
			this.RaiseSelectionChanged(System.EventArgs.Empty);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			// Each press toggles the popup state, so a press while the list is open only closes it
			// and pushes nothing. Picking an entry clears the state (OnClick), so the next press
			// opens the list again.
			popup = !popup;
			if (!popup)
				return;

			try
			{
				this.Focus();
			}
			catch (System.Security.SecurityException)
			{
			}

			// The popup is anchored at the control's bottom-left corner, so it opens just below
			// it.
			commands.PushCommand(this, nCommandID, cmd, new Point(0, this.ClientSize.Height), new CommandEventHandler(this.OnClick), CommandMenuFlags.None);
		}

		// common construct for focus events
		private void OnFocusChanged()
		{
			// The highlight depends on Focused, so the control is repainted at once through a
			// temporary Graphics that is disposed afterwards.
			Graphics graphics = this.CreateGraphics();
			OnDraw(graphics);
			graphics.Dispose();
		}

		protected override void OnLostFocus(System.EventArgs e)
		{
			OnFocusChanged();
		}

		protected override void OnGotFocus(System.EventArgs e)
		{
			OnFocusChanged();
		}

        public int SelectedId
		{
			get
			{
				return nPushID;
			}
		}

        public int ItemNumber
        {
            get
            {
                return nSubmenu;
            }
        }

		internal void RaiseSelectionChanged(EventArgs p_args)
		{
			if(this.SelectionChanged != null)
				this.SelectionChanged(this, p_args);
		}
	}

	internal sealed class CommandMenuItem : MenuItem
	{
		ICommand		cmd;
		int				nCommand;
		CommandEntry	entry;
		int				nDepth;

		/// <summary>
		/// nID -1 builds a disabled placeholder. For a virtual list, nID is kept as given and the
		/// parent command is used. With cmdInit, nID is already an index. Otherwise nID is a
		/// command ID and is converted to an index.
		/// </summary>
		internal CommandMenuItem(ICommandCollection commands, CommandEntry p_pack, ICommand cmdInit, int nID) : base ()
		{
			entry = p_pack;
			OwnerDraw = true;
			if(nID == -1)
			{
				nCommand = -1;
				this.Enabled = false;
				return;
			}

			if((p_pack.Style & CommandStyles.VirtualList) != 0)
			{
				nCommand = nID;
				cmd = p_pack.Command;
				return;
			}
			else if(cmdInit != null)
			{
				nCommand = nID;
				cmd = cmdInit;
			}
			else
			{
				nCommand = commands.GetCommandIndexFromID(nID);
				cmd = commands.GetCommandFromIndex(nCommand);
			}
			this.Enabled = cmd.Enabled;

			ISubCommandList subList = cmd.SubCommands;
			// A command with sub-commands gets its own nested menu built under this item.
			if(subList != null && subList.Count != 0)
				BuildMenu(commands, cmd, this, p_pack.PrimaryHandler, p_pack.UsesExternalHandler, p_pack.SecondaryHandler, p_pack.UiOwner);
		}

		internal static void	BuildMenu(ICommandCollection p_commands, ICommand p_cmd, Menu p_menu, CommandEventHandler p_handlerPush, bool p_bExternalHandler, CommandEventHandler p_handlerFetch, IUIObject p_uiObject)
		{
			CommandMenuItem		item;
			int					nWidth, nHeight;
			bool				bGrid;
			int					nID;
			Command				itemCommand;
			CommandsEventArgs	cmdArgs;
			int					nColumn, nRow, nTotal;

			Menu.MenuItemCollection col = p_menu.MenuItems;
			CommandEntry entry = new CommandEntry(p_commands, p_cmd, p_handlerPush, p_bExternalHandler, p_handlerFetch, p_uiObject);
			int nDepth = 0; // depth is always 0 for menus
			ISubCommandList cmdsSub = entry.Command.SubCommands;
			int subCount = cmdsSub.Count;
			bool transposed = (entry.Style & CommandStyles.Transposed) != 0;

			// Without PreferImage the items form one row of subCount cells, in list order.
			if((entry.Style & CommandStyles.PreferImage) == 0)
			{
				bGrid = false;
				nWidth = subCount;
				nHeight = 1;
			}
			else
			{
				// Asks the fetch handler for a grid size; if it leaves the size empty, the size is
				// derived from the square root of the count.
				cmdArgs = new CommandsEventArgs(entry.Command.ID, -1);
				cmdArgs.nNotify = CommandEventNotify.Size;

				if(p_handlerFetch != null)
					p_handlerFetch(null, cmdArgs);

				if(!cmdArgs.size.IsEmpty)
				{
					nWidth = cmdArgs.size.Width;
					nHeight = cmdArgs.size.Height;
				}
				else
					GeometryMath.GetFloorAndCeilingSqrt(subCount, out nWidth, out nHeight);
				bGrid = true;
			}

			nColumn = 0;
			nRow = 0;
			// The grid can have more cells than sub-commands; each extra cell gets -1 and becomes
			// a disabled placeholder.
			nTotal = nWidth * nHeight;

			for(int nSubCommand = 0; nSubCommand < nTotal; nSubCommand++)
			{
				int nIndex;
				// Transposed fills the grid column by column. With width 3 and height 2, the cell
				// at row 0, column 1 takes list entry 1*2+0 = 2.
				if(transposed)
					nIndex = nColumn * nHeight + nRow;
				else
					nIndex = nSubCommand;

				int nListCommand;
				if(nIndex < subCount)
					nListCommand = cmdsSub[nIndex];
				else
					nListCommand = -1;

				if(nListCommand == -1 || (entry.Style & CommandStyles.VirtualList) != 0)
				{
					itemCommand = null;
					nID = nListCommand;
				}
				else
				{
					nID = p_commands.GetCommandIndexFromID(nListCommand);
					itemCommand = p_commands.GetCommandFromIndex(nID);
					// A smart list with exactly one entry is replaced by that entry. Its value is
					// passed as an ID with no command, so the constructor resolves it.
					if((itemCommand.Style & CommandStyles.SmartList) != 0 && itemCommand.SubCommands.Count == 1)
					{
						nID = itemCommand.SubCommands[0];
						itemCommand = null;
					}
				}

				item = new CommandMenuItem(p_commands, entry, itemCommand, nID);
				item.nDepth = nDepth;

				// Break on the first cell of each grid row starts a new menu column.
				if(bGrid && nColumn == 0)
					item.Break = true;

				col.Add(item);

				nColumn++;
				if(nColumn == nWidth)
				{
					nColumn = 0;
					nRow++;
				}
			}
		}

		internal static void SyncSystemPainter(ICommandCollection commands, CommandStyles style)
		{
			commands.Painter.SyncSystem(true, style);
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			CommandPaintFlags	flags;

			flags = entry.PaintFlags;
			if(nDepth != 0)
				flags |= CommandPaintFlags.IndentText;
			entry.Commands.Painter.OnDrawItem(entry.Commands, ChartUtil.AdjustDrawItemEventArgs(e, null, nCommand), flags, cmd, nCommand);
		}

		private void FillCommand(out ICommand p_cmd, out int p_id)
		{
			// Owner-draw entries measure using the entry's own command and ID, not this item's.
			if(entry.IsOwnerDraw)
			{
				p_cmd = entry.Command;
				p_id = entry.CommandId;
			}
			else
			{
				p_cmd = cmd;
				p_id = nCommand;
			}
		}

		protected override void OnMeasureItem(MeasureItemEventArgs e)
		{
			ICommand cmd;
			int nItem;
			MeasureItemCmdEventArgs measureArgs;
			CommandPaintFlags flags;

			this.FillCommand(out cmd, out nItem);

			measureArgs = ChartUtil.AdjustMeasureItemEventArgs(e, null, nItem, e.Index);

			flags = entry.PaintFlags;
			if(nDepth != 0)
				flags |= CommandPaintFlags.IndentText;

			entry.Commands.Painter.OnMeasureItem(entry.Commands, measureArgs, flags, cmd, nItem);

			e.ItemWidth = measureArgs.ItemWidth;
			e.ItemHeight = measureArgs.ItemHeight;
		}

		protected override void OnClick(EventArgs e)
		{
			CommandsEventArgs	args;
			int				nPopupID;
			object			ui;
			int				nSubOffset;

			// Virtual-list items pass their index negated.
			if((entry.Style & CommandStyles.VirtualList) != 0)
				nSubOffset = -nCommand;
			else
				nSubOffset = nCommand;

			// Without a primary handler, the collection performs the push itself.
			if(entry.PrimaryHandler == null)
			{
				entry.Commands.PushCommand(null, nSubOffset, cmd, true, entry.UiOwner);
				return;
			}

			if(!entry.UsesExternalHandler)
			{
				args = new CommandsEventArgs(null, cmd.ID, nCommand, -1, -1);
				ui = null;
			}
			else
			{
				int		nSubID;
				ISubCommandList cmdsSub;

				// With an external handler, the push is processed first. The args carry the popup
				// ID with the parent's ID if the command has sub-commands, or with the sub ID
				// otherwise. The sender becomes the context menu's source control.
				nPopupID = entry.Commands.ProcessPush(this, nSubOffset, cmd, out nSubID);
				cmdsSub = cmd.SubCommands;
				if(cmdsSub != null && cmdsSub.Count != 0)
					args = new CommandsEventArgs(cmd.ID, nPopupID);
				else
					args = new CommandsEventArgs(nPopupID, nSubID);
				ui = this.GetContextMenu().SourceControl;
			}
			args.uiObject = entry.UiOwner;
			entry.PrimaryHandler(ui, args);
		}
	}
}
