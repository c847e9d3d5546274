/*
 * Builds menu state for commands and shows Windows Forms context menus for a command collection.
 * CommandEntry records a command's style, handlers and UI owner, and works out its paint flags
 * once, from the style bits, in its constructor. CommandMenuUI builds a new ContextMenu on each
 * ShowMenu call. It calls SyncSystemPainter with the command style before BuildMenu fills the
 * items, then shows the menu at the given point. Menu font and check size come straight from
 * SystemInformation.
 */
namespace DravoTec.WinForms
{
	using DravoTec.WinForms.Internal;
	using System.Windows.Forms;
	using System.Drawing;

    internal sealed class CommandEntry
    {
        internal CommandStyles Style;
        internal ICommandCollection Commands;
        internal CommandPaintFlags PaintFlags;
        internal ICommand Command;
        internal CommandEventHandler PrimaryHandler;
        internal CommandEventHandler SecondaryHandler;
        internal int CommandId;
        internal bool IsOwnerDraw;
        internal bool UsesExternalHandler;
        internal IUIObject UiOwner;

        public CommandEntry(ICommandCollection commands, ICommand command, CommandEventHandler primaryHandler, bool usesExternalHandler, CommandEventHandler secondaryHandler, IUIObject uiOwner)
        {
            this.Commands = commands;
            this.Command = command;
            this.Style = command.Style;
            this.PrimaryHandler = primaryHandler;
            this.SecondaryHandler = secondaryHandler;
            this.CommandId = command.ID;
            // Starts from the OwnerDraw style bit; a VirtualList style later forces it to true.
            this.IsOwnerDraw = (this.Style & CommandStyles.OwnerDraw) != 0;
            this.UsesExternalHandler = usesExternalHandler;
            this.UiOwner = uiOwner;
            // Every entry gets these base flags. The branches below only add to them, except
            // PreferImage, which clears NoImage.
            this.PaintFlags = CommandPaintFlags.List | CommandPaintFlags.NoSelector | CommandPaintFlags.MenuBar | CommandPaintFlags.Text;
            if ((this.Style & CommandStyles.VirtualList) != CommandStyles.None)
            {
                this.PaintFlags |= CommandPaintFlags.NoImage;
                this.IsOwnerDraw = true;
            }
            else
            {
                this.PaintFlags |= CommandPaintFlags.ComboEdit;
            }
            if (primaryHandler != null)
            {
                // NoListSel is set only when a primary handler is supplied.
                this.PaintFlags |= CommandPaintFlags.NoListSel;
            }
            if ((this.Style & CommandStyles.PreferImage) != CommandStyles.None)
            {
                // PreferImage is checked after VirtualList so it can undo the NoImage set there.
                // For example, VirtualList plus PreferImage ends with MenuFixes and no NoImage,
                // while IsOwnerDraw stays true.
                this.PaintFlags |= CommandPaintFlags.MenuFixes;
                this.PaintFlags &= ~CommandPaintFlags.NoImage;
            }
        }
    }

	internal sealed class CommandMenuUI : ICommandUI
	{
		private static ContextMenu CreateContextMenu(ICommandCollection commands, ICommand command, CommandEventHandler handler, CommandMenuFlags flags, CommandEventHandler secondaryHandler, IUIObject uiOwner)
		{
			ContextMenu ctxMenu = new ContextMenu();
			CommandMenuItem.SyncSystemPainter (commands, command.Style);
			// Of the flag bits, only ExternalHandler reaches BuildMenu, and it arrives as a bool.
			CommandMenuItem.BuildMenu (commands, command, ctxMenu, handler, (flags & CommandMenuFlags.ExternalHandler) != CommandMenuFlags.None, secondaryHandler, uiOwner);
			return ctxMenu;
		}

		void ICommandUI.ShowMenu (object owner, Point position, ICommandCollection commands, ICommand command, CommandEventHandler handler, CommandMenuFlags flags, CommandEventHandler secondaryHandler, IUIObject uiOwner)
		{
			// Because the menu is rebuilt on every call, its items match the collection as it
			// stands when shown.
			ContextMenu ctxMenu = CreateContextMenu (commands, command, handler, flags, secondaryHandler, uiOwner);
			ctxMenu.Show (owner as Control, position);
		}

		Font ICommandUI.MenuFont
		{
			get { return SystemInformation.MenuFont; }
		}

		Size ICommandUI.MenuCheckSize
		{
			get { return SystemInformation.MenuCheckSize; }
		}

		bool ICommandUI.IsClient
		{
			get { return true; }
		}
	}
}
