/*
 * Shows a list of commands in a combo box, where each item is a command index stored as an int and
 * drawn and measured by the collection's painter. PopulateItems must run before painting, because
 * OnDrawItem and OnMeasureItem turn each stored int back into a command through the same
 * collection. A selector command can limit the items to its custom list, and any list entries that
 * fall outside the scanned run are appended afterwards.
 */
namespace DravoTec.WinForms
{
	using System;
	using System.Windows.Forms;

	using DravoTec.WinForms.Internal;

	internal sealed class CommandComboBox : ComboBox
	{
		/// <summary>
		/// Source of every command shown here; items hold indices into it, not command objects.
		/// </summary>
		ICommandCollection	commands;
		public CommandComboBox(ICommandCollection commands) : base()
		{
			DrawMode = DrawMode.OwnerDrawFixed;
			this.commands = commands;
		}
		public void	PopulateItems(int selector, int firstItem, int count)
		{
			Command	cmd;
			ComboBox.ObjectCollection items;
			ISubCommandList subList;
			int nIndex;
			int nItem;

			items		= this.Items;
			subList		= null;
			// A selector of -1 means no filter, so every command in the run is added.
			if(selector != -1)
			{
				cmd = commands.GetCommandFromIndex(selector);
				if((cmd.Style & CommandStyles.Selector) != 0)
				{
					ICommand selectorCommand = cmd;
					if((selectorCommand.State & CommandStates.CustomList) != 0)
						subList = cmd.SubCommands;
				}
			}

			nItem = 0;
			for(;;)
			{
				cmd = commands.GetCommandFromIndex(firstItem);
				// A count of -1 scans to the end of the group: it stops at a null or non-group
				// command, or at a later group head (the first item may itself be a head).
				if(count == -1)
				{
					if(cmd == null || (cmd.Style & CommandStyles.Group) == 0)
						break;
					if((cmd.Style & CommandStyles.GroupHead) == CommandStyles.GroupHead && nItem != 0)
						break;
				}

				bool include;
				if(subList == null)
					include = true;
				else
				{
					include = false;
					int nID = cmd.ID;
					// Linear search by ID; a command is kept only if its ID appears in the
					// selector's list.
					foreach(int nListID in subList)
					{
						if(nListID == nID)
						{
							include = true;
							break;
						}
					}
				}

				if(include)
				{
					// Items are boxed command indices; when several commands are checked, the last
					// one added becomes the selection.
					nIndex = items.Add(firstItem);
					if(cmd.Checked)
						SelectedIndex = nIndex;
				}

				firstItem++;
				nItem++;
				if(count != -1 && nItem >= count)
					break;
			}

			if(subList == null)
				return;

			// Custom list entries are IDs, so each is mapped to an index and added only if the run
			// did not already include it.
			foreach(int nID in subList)
			{
				int nCommand = commands.GetCommandIndexFromID(nID);
				if(items.Contains(nCommand))
					continue;

				cmd = commands.GetCommandFromIndex(nCommand);
				nIndex = items.Add(nCommand);
				if(cmd.Checked)
					SelectedIndex = nIndex;
			}
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			int		nIndex = e.Index;
			int		nItem;
			Command	cmd;
			CommandPaintFlags flags;

			// An index of -1 arrives for an empty combo; there is nothing to draw.
			if(nIndex == -1)
				return;
			nItem = (int)Items[nIndex];
			cmd = this.commands.GetCommandFromIndex(nItem);
			flags = CommandPaintFlags.List | CommandPaintFlags.NoSelector | CommandPaintFlags.NoCheck |
				CommandPaintFlags.Text | CommandPaintFlags.Combo;
			if((e.State & DrawItemState.ComboBoxEdit) != 0)
				flags |= CommandPaintFlags.ComboEdit;
			commands.Painter.OnDrawItem(this.commands, ChartUtil.AdjustDrawItemEventArgs(e, null, nItem), flags, cmd, nItem);
		}

		protected override void OnMeasureItem(MeasureItemEventArgs e)
		{
			int		nIndex = e.Index;
			int		nItem;
			Command	cmd;

			if(nIndex == -1)
				return;
			nItem = (int)Items[nIndex];
			cmd = this.commands.GetCommandFromIndex(nItem);

			commands.Painter.OnMeasureItem(commands, ChartUtil.AdjustMeasureItemEventArgs(e, null, nItem, e.Index), CommandPaintFlags.List | CommandPaintFlags.NoSelector | CommandPaintFlags.NoCheck | CommandPaintFlags.Text, cmd, nItem);
		}
	}
}
