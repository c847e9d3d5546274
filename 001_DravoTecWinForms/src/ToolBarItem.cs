/*
 * Binds one toolbar button to a command found by its numeric id in the owning toolbar's command
 * collection. An id given before the item has a toolbar is held in commandIndex and resolved once
 * the ToolBar property is set. After attachment, the CommandId setter looks up the index and
 * command, syncs a selector's sub-command selection and repaints. Serialize writes the bound
 * command's id, or -1 when none, and on read sends the id back through that setter.
 */
namespace DravoTec.WinForms
{
    using DravoTec.WinForms;
    using DravoTec.WinForms.Internal;
    using System.Drawing;

    public sealed class ToolBarItem : IPersistable
    {
        private DravoTec.WinForms.ToolBar toolBar;
        private int commandIndex;
        private ICommand command;
        internal Rectangle bounds;

        public ToolBarItem()
        {
        }

        /// <summary>
        /// No toolbar yet, so the id is only kept in commandIndex until the item is attached.
        /// </summary>
        public ToolBarItem(int commandId)
        {
            this.commandIndex = commandId;
        }

        public ToolBarItem(CommandId commandId) : this((int)commandId)
        {
        }

        internal ToolBarItem(DravoTec.WinForms.ToolBar toolBar)
        {
            this.toolBar = toolBar;
        }

        /// <summary>
        /// With a toolbar present, assigning CommandId resolves the id against its commands at
        /// once.
        /// </summary>
        internal ToolBarItem(DravoTec.WinForms.ToolBar toolBar, int commandId) : this(toolBar)
        {
            this.CommandId = commandId;
        }

        /// <summary>
        /// On read, id starts at 0 and takes whatever persist supplies; it then goes through the
        /// CommandId setter so it is resolved against the toolbar if one is attached.
        /// </summary>
        void IPersistable.Serialize(bool serialize, IPersistBase persist)
        {
            int id = 0;
            if (serialize)
            {
                if (this.command != null)
                {
                    id = this.command.ID;
                }
                else
                {
                    id = -1;
                }
            }
            persist.Serialize("Cmd", ref id, 0);
            if (!serialize)
            {
                this.CommandId = id;
            }
        }

        internal int CommandIndex
        {
            get
            {
                return this.commandIndex;
            }
        }

        internal ICommand Command
        {
            get
            {
                return this.command;
            }
        }

        internal DravoTec.WinForms.ToolBar ToolBar
        {
            get
            {
                return this.toolBar;
            }
            set
            {
                if (this.toolBar != value)
                {
                    this.toolBar = value;
                    // Before attachment commandIndex holds the pending id; once attached it holds a
                    // collection index, so the bound command's own id is used instead.
                    this.CommandId = this.command != null ? this.command.ID : this.commandIndex;
                }
            }
        }

        /// <summary>
        /// Reports -1 whenever no command is bound, even when a pending id is stored in
        /// commandIndex.
        /// </summary>
        public int CommandId
        {
            get
            {
                if (this.command == null)
                {
                    return -1;
                }
                return this.command.ID;
            }
            set
            {
                ICommandCollection commands;
                int subIndex;
                int count;
                // -1 is the "no command" marker and clears both the index and the bound command.
                if (value == -1)
                {
                    this.commandIndex = -1;
                    this.command = null;
                }
                else if (this.toolBar != null)
                {
                    commands = ((IToolBar)this.toolBar).Commands;
                    this.commandIndex = commands.GetCommandIndexFromID(value);
                    this.command = commands.GetCommandFromIndex(this.commandIndex);
                    // Selector commands change layout, so the toolbar is asked to lay out again,
                    // and their selected sub-command is brought into line with the commands.
                    if (this.command != null && (this.command.Style & CommandStyles.Selector) == CommandStyles.Selector)
                    {
                        ISubCommandList subCommands = this.command.SubCommands;
                        this.toolBar.RequestLayout();
                        if ((this.command.Style & CommandStyles.VirtualList) != CommandStyles.VirtualList)
                        {
                            // For a regular list, SelectSubCommand is called for each sub-command
                            // whose entry in the collection is Checked, in list order.
                            subIndex = 0;
                            count = subCommands.Count;
                            while (subIndex < count)
                            {
                                if (commands[subCommands[subIndex]].Checked)
                                {
                                    this.toolBar.SelectSubCommand(this.command, subIndex);
                                }
                                subIndex++;
                            }
                        }
                        else
                        {
                            // A virtual list has no per-entry check state to read here, so its
                            // selection is reset to the first entry.
                            subCommands.SelectedIndex = 0;
                        }
                    }
                    this.toolBar.Repaint();
                }
                else
                {
                    // Without a toolbar there is nothing to look up, so the id waits in
                    // commandIndex for the ToolBar setter.
                    this.commandIndex = value;
                }
            }
        }
    }
}
