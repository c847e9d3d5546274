/*
 * Holds a set of menu commands. Their definitions are read lazily from a binary "Commands"
 * resource, and their icons are slices of one horizontal strip image. Init opens the binary stream
 * and sets the ID ranges. GetCommand then builds each Command on first access from that store, and
 * Merge appends another resource's commands and image under reserved IDs. Pushing a command runs
 * PushCommandTree, which updates checked states for toggles, radio groups and selectors and then
 * raises the command or change events. Serialize persists only dirty commands and the image, and
 * the static CmdUI is shared by every collection and by the painter.
 */
#pragma warning disable 1587 // XML comment is not placed on a valid language element

namespace DravoTec.WinForms
{
	using System;
	using System.Collections;
	using System.Diagnostics.CodeAnalysis;
	using System.Drawing;
	using System.Resources;
	using System.Runtime.CompilerServices;
    using System.ComponentModel;
    using DravoTec.WinForms.Internal;
    using System.Globalization;

    /// <summary>
    /// Provides access to control commands set.
    /// </summary>
    /// <remarks>
    /// Use command container properties to access command collections.
    /// </remarks>
    public sealed class CommandCollection : MarshalByRefObject, ICollection, ICommandCollection, IDisposable, IPersistable
    {
        /// <summary>
        /// The default command UI class
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        public static ICommandUI CmdUI
        {
            get
            {
                return cmdUI;
            }
            set
            {
                // The field is static, so assigning it affects every collection. IsClient is read
                // from value, so value must be non-null, and it is cached in cmdUIClient because
                // PushCommandTree and DelayedInit test it on each call.
                cmdUI = value;
                cmdUIClient = cmdUI.IsClient;

                // Also stored as PaintXP's static commandUi, so the painter works with the same UI
                // object.
                PaintXP.commandUi = value;
            }
        }

        static ICommandUI cmdUI;
        static bool cmdUIClient;

        /// <summary>
        /// Resource set plus the memory stream and reader over its "Commands" bytes. It is passed
        /// by ref to Command constructors when commands are created lazily in GetCommand or built
        /// in Merge.
        /// </summary>
        private ResourceStore commandsBinary;
        /// <summary>
        /// Number of used slots in commands. Slots below it may still be null until GetCommand
        /// fills them.
        /// </summary>
        private int commandsCount;
        /// <summary>
        /// Number of commands described by the binary resource, read from its first Int32 in Init.
        /// These occupy slots 0 to loadedCommandsCount-1 and map to IDs by a fixed offset from
        /// firstCommandId.
        /// </summary>
        private int loadedCommandsCount;
        private Command[] commands;
        /// <summary>
        /// ID of slot 0. Together with loadedCommandsCount it gives the direct lookup in
        /// getCommandIndexFromID.
        /// </summary>
        private int firstCommandId;
        /// <summary>
        /// Inclusive upper bound checked by IsInRange; Init substitutes loadedCommandsCount when
        /// passed -1.
        /// </summary>
        private int lastCommandId;
        /// <summary>
        /// Start of the ID block handed out by ReserveCommands. reservedCommandsLast is the next
        /// free ID, and ResetReserved rewinds it to this base.
        /// </summary>
        private int reservedCommandsBase;
        private int reservedCommandsLast;
        /// <summary>
        /// Horizontal strip holding all command icons, each imageStep pixels wide. It is loaded by
        /// ReloadImage and replaced by AppendImage.
        /// </summary>
        private System.Drawing.Image image;
        private int imageStep;
        private int imageHeight;
        private ICommandPaint painter;
        /// <summary>
        /// Bit set of CommandFlags: Interactive, the range markers that steer Serialize, ImageDirty
        /// and IgnoreDirty.
        /// </summary>
        private CommandFlags flags;
        /// <summary>
        /// Invariant culture fixed in the constructor. Init uses it to format slot numbers as
        /// resource keys for command texts.
        /// </summary>
        private CultureInfo culture;
        private ILinkHost linkHost;

        /// <summary>
        /// Create a Command Collection object
        /// </summary>
        public CommandCollection()
        {
            // Starts with a PaintXP painter and only Interactive set, which is also the default
            // Serialize compares the flags against.
            painter = new PaintXP();
            culture = CultureInfo.InvariantCulture;
            flags = CommandFlags.Interactive;
        }

        /// <summary>
        /// Dispose unmanaged resources
        /// </summary>
		public void Dispose()
        {
            // Painter and image are set to null after disposal, so a repeated Dispose skips them.
            if (painter != null)
            {
                painter.Dispose();
                painter = null;
            }
            if (image != null)
            {
                image.Dispose();
                image = null;
            }
            // These are the reader and stream opened over the "Commands" bytes in Init; both are
            // closed here.
            if (commandsBinary.reader != null)
            {
                commandsBinary.reader.Close();
                commandsBinary.stream.Close();
            }
        }

        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        void IPersistable.Serialize(bool saving, IPersistBase pb) 
        {
            // With DiscardDefaults set, nothing at all is written or read, not even the flags.
            if (0 != (pb.Flags & ObjFlags.DiscardDefaults))
                return;

            // Flags go first because on load they decide whether a command list and a picture
            // follow. Interactive is passed as the default value.
            this.flags = (CommandFlags)pb.Serialize("Flags", (Enum)this.flags, (Enum)CommandFlags.Interactive);

            // Commands are stored only once UpdateRangeFlags has marked a change. InRange means a
            // loaded command changed, so saving starts at slot 0. OutOfRange alone starts after
            // the loaded block, at loadedCommandsCount.
            if ((this.flags & (CommandFlags.InRange | CommandFlags.OutOfRange)) != 0)
            {
                if (saving)
                {
                    // For example, with 50 loaded and 53 used slots and only OutOfRange set, slots
                    // 50 to 52 are examined.
                    int count = this.commandsCount;
                    int start = ((this.flags & CommandFlags.InRange) != 0) ? 0 : this.loadedCommandsCount;

                    pb.Serialize("CommandCount", ref this.commandsCount, 0);

                    for (int i = start; i < count; i++)
                    {
                        ICommand command = commands[i];

                        // Slots that were never created are null and are skipped, and only
                        // commands carrying the Dirty state are written.
                        if ((null != command) && (0 != (command.State & CommandStates.Dirty)))
                            pb.Serialize("Command", command, (string)null, ObjFlags.None);
                    }

                    // an empty command marks the end of the list
                    pb.Serialize("Command", new Command(this, -1, 0), (string)null, ObjFlags.None);
                }
                else 
                {
                    // The local shadows the field, so the stored count can be compared with the
                    // current one before growing the array.
                    int commandsCount = 0;
                    pb.Serialize("CommandCount", ref commandsCount, 0);
                    // The array only ever grows here. setCommandCount copies the current used
                    // slots before the field is overwritten, so the order of these two lines
                    // matters.
                    if (commandsCount > this.commandsCount)
                        setCommandCount(commandsCount);
                    this.commandsCount = commandsCount;

                    // Reads commands until the end marker written on save, whose Position is -1.
                    // Every other command goes back to the slot given by its own Position.
                    for (;;)
                    {
                        Command command = new Command(this);
                        pb.Serialize("Command", command, "Command", ObjFlags.None);
                        if (command.Position == -1)
                            break;
                        this.commands[command.Position] = command;
                    }
                }
            }

            // The icon strip is persisted only after ReplaceImage or AppendImage marked it dirty.
            if ((flags & CommandFlags.ImageDirty) != 0)                
            {
                pb.Serialize("Picture", ref image);
            }
        }

        /// <summary>
        /// Reads a named object from whichever resource set is currently in commandsBinary and
        /// casts it to Image. Merge relies on this while its own set is swapped in.
        /// </summary>
        private Image loadImage(string name)
        {
            return (Image) this.commandsBinary.resources.GetObject(name);
        }

        /// <summary>
        /// Loads the strip only if none is present yet, then hands it to the painter with the step
        /// width and the strip's height.
        /// </summary>
        private void ReloadImage()
        {
            if (null == this.image)
                this.image = loadImage("Image");
            this.imageHeight = this.image.Size.Height;
            this.painter.SetImage(this.image, this.imageStep, imageHeight);
        }

        /// <summary>
        /// Allocates exactly count slots and copies the first commandsCount entries. count must
        /// therefore be at least commandsCount, and callers update commandsCount themselves
        /// afterwards.
        /// </summary>
        private void setCommandCount(int count)
        {
            Command[] newCommands = new Command[count];
            if (null != this.commands)
                Array.Copy(this.commands, 0, newCommands, 0, this.commandsCount);
            this.commands = newCommands;
        }

        /// <summary>
        /// Runs PushCommandTree, then decides between firing the command and opening a submenu. A
        /// command without subcommands raises the command event with the tree result and parent
        /// index, and returns false. With subcommands and noMenu set, the event carries the command
        /// ID and the tree result instead. Only a command with subcommands and noMenu false returns
        /// true, telling the caller to show its menu.
        /// </summary>
        bool ICommandCollection.PushCommand(object chart, int anchor, ICommand command, bool noMenu, IUIObject obj)
        {
            // A null command changes nothing and asks for no menu.
            if (null == command)
                return false;
            int parentIndex;
            int pos = this.PushCommandTree(chart, anchor, command, out parentIndex);

            ISubCommandList list = command.SubCommands;
            if ((list == null) || (list.Count == 0))
            {
                this.onCommand(pos, parentIndex, obj);
                return false; // ok
            }
            if (noMenu)
            {
                this.onCommand(command.ID, pos, obj);
                return false;
            }
            return true; // show the pushed command's subcommands
        }

        /// <summary>
        /// Push first; only if the pushed command has subcommands is its menu shown at pt, with no
        /// UI object.
        /// </summary>
        void ICommandCollection.PushCommand(object chart, int anchor, ICommand command, Point pt, CommandEventHandler eventSink, DravoTec.WinForms.Internal.CommandMenuFlags flags)
        {
            if (((ICommandCollection)this).PushCommand(chart, anchor, command, false, null))
                ((ICommandCollection)this).ShowCommandMenu(command, anchor, chart, pt, eventSink, flags, null);
        }
        
        void ICommandCollection.ShowCommandMenu(ICommand command, int anchor, object chart, Point pt, CommandEventHandler eventSink, DravoTec.WinForms.Internal.CommandMenuFlags flags, IUIObject obj)
        {
            // With no command given, the menu is built for the command in slot anchor, which
            // GetCommand creates if needed.
            if (command == null)
                command = GetCommand(anchor);

            // The delegate passed is the subscriber list at this moment; handlers added to the
            // event later are not part of it.
            cmdUI.ShowMenu(chart, pt, this, command, eventSink, flags, this.onCommandEvent, obj);
        }
        
        /// <summary>
        /// Hands out consecutive ID blocks. With base 500, reserving 3 returns 500 and moves the
        /// next free ID to 503; reserving 2 then returns 503. A count of zero returns the next free
        /// ID without advancing it.
        /// </summary>
        int ICommandCollection.ReserveCommands(int count)
        {
            int firstCommandIndex = reservedCommandsLast;
            reservedCommandsLast += count;
            return firstCommandIndex;
        }

        void ICommandCollection.ResetReserved()
        {
            // Rewinds to the base given in Init, so IDs handed out before can be handed out again.
            reservedCommandsLast = reservedCommandsBase;
        }

        /// <summary>
        /// While set, UpdateRangeFlags records nothing and image edits leave ImageDirty alone, so
        /// changes are not marked for saving.
        /// </summary>
        bool ICommandCollection.IgnoreDirty
        {
            get
            {
                return 0 != (flags & CommandFlags.IgnoreDirty);
            }
            set
            {
                if (value)
                    flags |= CommandFlags.IgnoreDirty;
                else
                    flags &= ~CommandFlags.IgnoreDirty;
            }
        }

        void ICommandCollection.OnCommandEvent(DravoTec.WinForms.Internal.CommandsEventArgs e)
        {
            this.OnCommand(e);
        }

        /// <summary>
        /// Raises the command event with arguments the caller has already built.
        /// </summary>
        internal void OnCommand(DravoTec.WinForms.Internal.CommandsEventArgs e)
        {
            if (this.onCommandEvent != null)
                this.onCommandEvent(this, e);
        }
		
        /// <summary>
        /// Builds arguments only when someone is subscribed, and attaches the UI object that
        /// triggered the push.
        /// </summary>
        private void onCommand(int id, int parentId, DravoTec.WinForms.Internal.IUIObject uiObject)
        {
            DravoTec.WinForms.Internal.CommandsEventArgs args;
            if (this.onCommandEvent != null)
            {
                args = new DravoTec.WinForms.Internal.CommandsEventArgs(id, parentId);
                args.uiObject = uiObject;
                this.onCommandEvent(this, args);
            }
        }

        void ICommandCollection.OnCommandChange(object chart, int id, int parentId, int markerValueIndex, int seriesIndex)
        {
            this.onCommandChange(chart, id, parentId, markerValueIndex, seriesIndex);
        }

        /// <summary>
        /// PushCommandTree fills markerValueIndex and seriesIndex with the position and ID of the
        /// command it unchecked.
        /// </summary>
        private void onCommandChange(object chart, int id, int parentId, int markerValueIndex, int seriesIndex)
        {
            if (this.onCommandChangeEvent != null)
                this.onCommandChangeEvent(this, new DravoTec.WinForms.Internal.CommandsEventArgs(chart, id, parentId, markerValueIndex, seriesIndex));
        }

        void ICommandCollection.OnDrawItem(Graphics graphics, Font font, int id, int parentID, int x, int y, int w, int h, DrawItemCmdState state, int itemIndex)
        {
            // Packs the separate coordinates into one Rectangle for subscribers.
            if (this.onDrawItemEvent != null)
                this.onDrawItemEvent(this, new DravoTec.WinForms.Internal.DrawItemCmdEventArgs(
                    graphics, font, new Rectangle(x, y, w, h), 
                    id, state, parentID, itemIndex)
                    );
        }

        void ICommandCollection.OnMeasureItem(DravoTec.WinForms.Internal.MeasureItemCmdEventArgs e)
        {
            // Both dimensions get the same screen-scaled default before subscribers run. A handler
            // only changes what it wants to override, and without subscribers the default stands.
            e.ItemWidth = e.ItemHeight = ScaleInfoBase.LogicalToScreen(18);
            if (this.onMeasureItemEvent != null)
            {
                this.onMeasureItemEvent(this, e);
            }
        }

        void ICommandCollection.OnRederItem(DravoTec.WinForms.Internal.RenderItemCmdEventArgs e)
        {
            if (this.onRenderItemEvent != null)
                this.onRenderItemEvent(this, e);
        }

        Image ICommandCollection.LoadImage(string name)
        {
            return this.loadImage(name);
        }

        bool ICommandCollection.IsReserved(int ID)
        {
            // Inclusive at both ends, so the next free ID, reservedCommandsLast itself, also
            // counts as reserved. Before any reservation, only the base ID does.
            return ID >= this.reservedCommandsBase && ID <= this.reservedCommandsLast;
        }

        /// <summary>
        /// Loaded commands are found by offset: with firstCommandId 100 and 50 loaded, ID 120 maps
        /// to slot 20. IDs below 100, or at 150 and above, fall through to a linear scan of the
        /// slots after the loaded block, matching only commands that already exist. Returns -1 when
        /// nothing matches. The offset path can return a slot whose command has not been created
        /// yet.
        /// </summary>
        private int getCommandIndexFromID(int ID)
        {
            if (ID >= this.firstCommandId)
            {
                int index = ID - this.firstCommandId;
                if (index < this.loadedCommandsCount)
                    return index;
            }
            for (int i = this.loadedCommandsCount; i < this.commandsCount; i++)
            {
                ICommand cmd = this.commands[i];
                if ((cmd != null) && (cmd.ID == ID))
                {
                    return i;
                }
            }
            return -1;
        }

        internal bool IsInRange(int ID)
        {
            // Inclusive bounds, both set by Init.
            return ID >= this.firstCommandId && ID <= this.lastCommandId;
        }

        /// <summary>
        /// Marks which part of the list needs saving. Both flags can end up set, and neither is
        /// cleared here. Returns false when IgnoreDirty suppresses the marking.
        /// </summary>
        internal bool UpdateRangeFlags(int ID)
        {
            if ((flags & CommandFlags.IgnoreDirty) != 0)
                return false;
            if (IsInRange(ID))
                flags |= CommandFlags.InRange;
            else
                flags |= CommandFlags.OutOfRange;
            return true;
        }

		/// <summary>
		/// Gets the culture info
		/// </summary>
		///<value>The culture info.</value>
		internal CultureInfo Culture
        {
            get { return culture; }
        }

        ICommandPaint ICommandCollection.Painter
        {
            get
            {
                return painter;
            }
            set
            {
                painter = value;
            }
        }

        bool ICommandCollection.DelayedInit(bool forceSerialization)
        {
            // The icon strip is loaded only on demand: when forced, or when the static UI is a
            // client. Returns true only when the strip was loaded by this call; once an image
            // exists, calls return false.
            if ((image == null) && (forceSerialization || cmdUIClient))
            {
                ReloadImage();
                return true;
            }
            return false;
        }

        void ICommandCollection.Init(ResourceSet rs, int imageStep, int firstCommandId, int lastCommandId, int reservedBase, ILinkHost linkHost)
        {
            // The "Commands" bytes of rs are stored either as a Base64 string or as a raw byte
            // array. Both forms end up as a read-only memory stream with a reader, and rs becomes
            // the current resource set.
            ResourceSet resourceSetCur = this.commandsBinary.resources;
            this.commandsBinary.resources = rs;
            object bytesObj = this.commandsBinary.resources.GetObject("Commands");
            string bytesObjStr = bytesObj as string;
            if (null != bytesObjStr)
            {
                byte[] bytes = Convert.FromBase64String(bytesObjStr);
                this.commandsBinary.stream = new System.IO.MemoryStream(bytes, false);
                this.commandsBinary.reader = new System.IO.BinaryReader(this.commandsBinary.stream);
            }
            else
            {
                this.commandsBinary.stream = new System.IO.MemoryStream((byte[])bytesObj, false);
                this.commandsBinary.reader = new System.IO.BinaryReader(this.commandsBinary.stream);
            }

            // A second Init with firstCommandId -1 keeps IDs, slots and image and only reloads the
            // texts of created commands, keyed by slot number; for example, slot 7 reads the
            // string "7".
            if ((resourceSetCur != null) && (firstCommandId == -1))
            {
                // only refresh the texts from the new resource set
                for (int i = 0; i < this.loadedCommandsCount; i++)
                {
                    ICommand command = this.commands[i];
                    if (command != null)
                        command.Text = rs.GetString(i.ToString(culture));
                }
                return;
            }

            // The first Int32 of the stream is the count of loaded commands. A nonzero count
            // already restored by Serialize is kept.
            this.loadedCommandsCount = this.commandsBinary.reader.ReadInt32();
            if (this.commandsCount == 0)
                this.commandsCount = this.loadedCommandsCount;

            this.firstCommandId = firstCommandId;
            // -1 stands for loadedCommandsCount.
            this.lastCommandId = (lastCommandId == -1) ? this.loadedCommandsCount : lastCommandId;
            // Starting both at reservedBase means no IDs have been handed out yet.
            this.reservedCommandsLast = this.reservedCommandsBase = reservedBase;

            // An array restored by Serialize is kept, so commands loaded from persisted state are
            // not overwritten.
            if (this.commands == null)
                this.commands = new Command[this.commandsCount];

            this.imageStep = imageStep;
            // Loads the icon strip right away, unlike DelayedInit, which loads it only on demand.
            ReloadImage();

            this.linkHost = linkHost;
        }

        /// <summary>
        /// Appends the commands and icons of another resource set. The current store is saved and
        /// rs is opened in its place. Its image is appended to the strip, count IDs are reserved,
        /// and count new commands are built into slots after the existing ones. Then the temporary
        /// stream is closed and the saved store restored. Returns the first reserved ID.
        /// </summary>
        int ICommandCollection.Merge(ResourceSet rs, int count)
        {
            (this as ICommandCollection).DelayedInit(true);

            // Kept so the lazy creation of the original commands reads from its own store again
            // once merging is done.
            ResourceSet resourceSetSaved = commandsBinary.resources;
            System.IO.MemoryStream mcStream = commandsBinary.stream;
            System.IO.BinaryReader mcReader = commandsBinary.reader;

            commandsBinary.resources = rs;
            object bytesObj = commandsBinary.resources.GetObject("Commands");
            string bytesObjStr = bytesObj as string;

            if (null != bytesObjStr)
            {
                byte[] bytes = Convert.FromBase64String(bytesObjStr);
                commandsBinary.stream = new System.IO.MemoryStream(bytes, false);
                commandsBinary.reader = new System.IO.BinaryReader(commandsBinary.stream);
            }
            else
            {
                commandsBinary.stream = new System.IO.MemoryStream((byte[])bytesObj, false);
                commandsBinary.reader = new System.IO.BinaryReader(commandsBinary.stream);
            }

            // imageShift is the icon index where the appended strip begins. The source image is
            // disposed once it has been copied.
            System.Drawing.Image imageSrc = loadImage("Image");
            
            int imageShift = this.AppendImage(imageSrc);
            imageSrc.Dispose();

            // For example, with 40 used slots and count 5, the new commands take slots 40 to 44
            // and IDs from mergeId on.
            int mergeId = (this as ICommandCollection).ReserveCommands(count);
            int toAddStart = this.commandsCount;
            this.setCommandCount(this.commandsCount + count);

            for (int i = 0; i < count; i++)
            { 
                Command command = new Command(this, ref commandsBinary, commandsCount, i, mergeId, imageShift);
                // commandsCount grows inside the loop, so each constructor gets the slot it is
                // stored in.
                this.commands[this.commandsCount++] = command;
            }
                        
            commandsBinary.stream.Close();
            commandsBinary.reader.Close();
            commandsBinary.resources = resourceSetSaved;
            commandsBinary.stream = mcStream;
            commandsBinary.reader = mcReader;

            // Selectors are set up only after the original store is back in place, each with its
            // own slot index.
            for (int i = 0; i < count; i++)
            {
                Command command = commands[toAddStart + i];
                if ((command.Style & CommandStyles.Selector) != 0)
                    command.SubCommands.InitSelector(toAddStart + i);
            }

            return mergeId;
        }

        void ICommandCollection.Remove(int index)
        {
            // The argument is looked up as an ID. Removing leaves a null slot, and the count
            // shrinks only when the last used slot goes. Gaps in the middle stay and still count
            // toward Count.
            int commandIndex = getCommandIndexFromID(index);
            if (commandIndex == -1)
                return;
            this.commands[commandIndex] = null;
            if (commandIndex == this.commandsCount - 1)
            {
                this.commandsCount--;
            }
        }

        ILinkHost ICommandCollection.LinkHost
        {
            get 
            {
                return linkHost;
            }
        }

        int ICommandCollection.GetCommandIndexFromID(int ID)
        {
            return this.getCommandIndexFromID(ID);
        }

        Command ICommandCollection.GetCommandFromIndex(int index)
        {
            return this.GetCommand(index);
        }

        internal Command GetCommand(int index)
        {
            // A loaded command is created on first access from the binary store. index serves both
            // as its slot and as its source position, and firstCommandId is its ID base. index
            // must lie inside the array.
            Command cmd = this.commands[index];
            if (null == cmd)
            {
                this.commands[index] = cmd = new Command(this, ref commandsBinary, index, index, firstCommandId, 0);
            }
            return cmd;
        }

        int ICommandCollection.ProcessPush(object chart, int anchor, ICommand command, out int parentIndex)
        {
            return this.PushCommandTree(chart, anchor, command, out parentIndex);
        }

        internal int PushCommandTree(object chart, int anchor, ICommand command, out int parentIndex)
        {
            // Applies the state change of pushing a command and returns the ID reported to
            // listeners. A virtual list stores -anchor as its selection and returns it. Toggle and
            // group commands update checked states as below. Any other command changes nothing and
            // returns its own ID, with parentIndex 0.
            int ID = command.ID;

            bool changed = false;
            int poppedPos = -1;
            int poppedId = -1;
            int result;

            parentIndex = 0;

            if (0 != (command.Style & CommandStyles.VirtualList))
            {
                command.SubCommands.SelectedIndex = -anchor;
                changed = true;
                result = -anchor;
            }
            else
            {
                result = ID;
                if ((command.Style & (CommandStyles.TwoState | CommandStyles.Group)) != 0)
                {
                    bool isGroup = (command.Style & CommandStyles.Group) != 0;
                    // ParentIndex 0 means no parent; any other value is used as a slot for
                    // GetCommand.
                    Command parent = (command.ParentIndex != 0) ? this.GetCommand(command.ParentIndex) : null;

                    // A child of a submenu acts as a radio item among the parent's subcommands.
                    if (0 != (command.State & CommandStates.Child))
                    {
                        // uncheck the sibling that was checked so far
                        IEnumerator sub = parent.SubCommands.GetEnumerator();
                        try
                        {
                            while (sub.MoveNext())
                            {
                                // Subcommands enumerate IDs, which are converted to slots before
                                // their state is read.
                                int child = (int)sub.Current;
                                int childPos = getCommandIndexFromID(child);
                                // Unknown child IDs are skipped, and unread child slots are
                                // created on demand.
                                if (childPos == -1)
                                    continue;
                                ICommand popped = this.GetCommand(childPos);
                                if (0 != (popped.State & CommandStates.Checked))
                                {
                                    poppedPos = childPos;
                                    poppedId = child;
                                    popped.State &= ~CommandStates.Checked;
                                    break;
                                }
                            }
                        }
                        finally
                        {
                            IDisposable disp = sub as IDisposable;
                            if (null != disp)
                                disp.Dispose();
                        }
                        // The pushed child becomes checked. The result is the parent's ID, and
                        // parentIndex carries the child's own ID.
                        command.State |= CommandStates.Checked;
                        parentIndex = ID;
                        result = parent.ID;
                    }
                    else if ((0 != (command.State & CommandStates.Checked)) && !isGroup)
                    {
                        // A checked two-state command that is not in a group just toggles off.
                        command.State &= ~CommandStates.Checked;
                    }
                    else
                    {
                        if (isGroup)
                        {
                            // walk back to the group head, unchecking the checked member
                            int pos = anchor;
                            while (pos >= 0)
                            {
                                Command member = this.GetCommand(pos);
                                if (0 != (member.State & CommandStates.Checked))
                                {
                                    member.State &= ~CommandStates.Checked;
                                    poppedPos = pos;
                                    poppedId = member.ID;
                                }
                                if ((member.Style & CommandStyles.GroupHead) == CommandStyles.GroupHead)
                                {
                                    parentIndex = anchor - pos;
                                    break;
                                }
                                pos--;
                            }

                            // If nothing checked was found behind, the scan goes ahead until the
                            // next group head or the first non-group command.
                            if (poppedPos == -1)
                            {
                                // the checked member may follow the pushed command
                                for (pos = anchor + 1; pos < commandsCount; pos++)
                                {
                                    Command member = this.GetCommand(pos);
                                    if (((member.Style & CommandStyles.GroupHead) == CommandStyles.GroupHead) || ((member.Style & CommandStyles.Group) == 0))
                                        break;
                                    if (0 != (member.State & CommandStates.Checked))
                                    {
                                        member.State &= ~CommandStates.Checked;
                                        poppedPos = pos;
                                        poppedId = member.ID;
                                        break;
                                    }
                                }
                            }
                        }
                        command.State |= CommandStates.Checked;
                        // Reports the ID of the slot parentIndex positions before the command;
                        // with Position equal to anchor this is the group head from the walk. For
                        // a plain two-state command parentIndex is 0, so its own ID is reported.
                        result = commands[command.Position - parentIndex].ID;
                    }
                    changed = true;

                    // A selector parent records which child is chosen and, with ChildImage, takes
                    // over the child's icon.
                    if ((parent != null) && (0 != (parent.Style & CommandStyles.Selector)))
                    {
                        parent.SubCommands.SelectedIndex = parent.SubCommands.IndexOf(ID);
                        if (0 != (parent.Style & CommandStyles.ChildImage))
                            parent.ImageIndex = command.ImageIndex;
                    }
                }
            }

            // The change event fires only for a client UI. It carries the position and ID of the
            // command that was unchecked, or -1 when there was none.
            if (changed && cmdUIClient && (this.onCommandChangeEvent != null))
                onCommandChange(chart, command.Position, ID, poppedPos, poppedId);

            return result;
        }

        bool ICommandCollection.Interactive
        {
            get
            {
                return (this.flags & CommandFlags.Interactive) != 0;
            }
            set
            {
                if (value)
                    this.flags |= CommandFlags.Interactive;
                else
                    this.flags &= ~CommandFlags.Interactive;
            }
        }

        int ICommandCollection.GetGroupHead(ICommand command, out int off)
        {
            // Walks back from the command's slot to the nearest group head and returns its ID,
            // with the distance in off; a command in slot 13 with its head in slot 10 gives off 3.
            // Returns -1 with off 0 when no head is found or the command's ID is unknown.
            off = 0;
            int index = this.getCommandIndexFromID(command.ID);
            int j = index;
            while (j >= 0)
            {
                Command c = this.GetCommand(j);
                if ((c.Style & CommandStyles.GroupHead) == CommandStyles.GroupHead)
                {
                    off = index - j;
                    return c.ID;
                }
                --j;
            }
            return -1;
        }
		
        
        /// <summary>
        /// Backing delegates; every raise above tests for null first.
        /// </summary>
        private event CommandEventHandler onCommandEvent;
        private event CommandEventHandler onCommandChangeEvent;
        private event DrawItemCmdEventHandler onDrawItemEvent;
        private event MeasureItemCmdEventHandler onMeasureItemEvent;
        private event RenderItemCmdEventHandler onRenderItemEvent;
        event CommandEventHandler ICommandCollection.CommandEvent
        {
            add
            {
                this.onCommandEvent += value;
            }
            remove
            {
                this.onCommandEvent -= value;
            }
        }
        event CommandEventHandler ICommandCollection.CommandChange
        {
            add
            {
                // Delegate.Combine and Delegate.Remove do the same as += and -= on the command
                // event.
                onCommandChangeEvent = (CommandEventHandler) Delegate.Combine(onCommandChangeEvent, value);
            }
            remove
            {
                onCommandChangeEvent = (CommandEventHandler) Delegate.Remove(onCommandChangeEvent, value);
            }
        }
        event DrawItemCmdEventHandler ICommandCollection.DrawItem
        {
            add
            {
                onDrawItemEvent = (DrawItemCmdEventHandler) Delegate.Combine(onDrawItemEvent, value);
            }
            remove
            {
                onDrawItemEvent = (DrawItemCmdEventHandler) Delegate.Remove(onDrawItemEvent, value);
            }
        }
        event MeasureItemCmdEventHandler ICommandCollection.MeasureItem
        {
            add
            {
                onMeasureItemEvent = (MeasureItemCmdEventHandler) Delegate.Combine(onMeasureItemEvent, value);
            }
            remove
            {
                onMeasureItemEvent = (MeasureItemCmdEventHandler) Delegate.Remove(onMeasureItemEvent, value);
            }
        }
        event RenderItemCmdEventHandler ICommandCollection.RenderItem
        {
            add
            {
                onRenderItemEvent = (RenderItemCmdEventHandler) Delegate.Combine(onRenderItemEvent, value);
            }
            remove
            {
                onRenderItemEvent = (RenderItemCmdEventHandler) Delegate.Remove(onRenderItemEvent, value);
            }
        }

        /// <summary>
        /// Gets or sets the command font
        /// </summary>
        public Font Font
        {
            get
            {
                return painter.Font;
            }
            set
            {
                painter.Font = value;
            }
        }

        /// <summary>
        /// Command indexer (by command id)
        /// </summary>
        /// <param name="commandId">The command id</param>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")]
        public Command this[CommandId commandId]
        {
            get
            {
                return this[(int)commandId];
            }
        }

        /// <summary>
        /// Command indexer (by command id)
        /// </summary>
        /// <param name="commandId">The command id</param>
        public Command this[int commandId]
        {
			get
			{
                // IDs of loaded commands are created on demand. Other IDs come from the scan, and
                // an unknown ID yields null.
                if (commandId >= this.firstCommandId)
                {
                    int i = commandId - this.firstCommandId;
                    if (i < this.loadedCommandsCount)
                    {
                        return this.GetCommand(i);
                    }
                }
                int position = this.getCommandIndexFromID(commandId);
                if (position == -1)
                    return null;
                return this.commands[position];
			}
        }

        /// <summary>
        /// Replace an image in the commands images list.
        /// </summary>
        /// <param name="index">The image index.</param>
        /// <param name="image">The image list.</param>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")]
        public void ReplaceImage(int index, System.Drawing.Image image)
        {
            (this as ICommandCollection).DelayedInit(true);
            // Marks the strip for Serialize unless IgnoreDirty is set.
            if (0 == (this.flags & CommandFlags.IgnoreDirty))
            {
                this.flags |= CommandFlags.ImageDirty;
            }
            Graphics g = Graphics.FromImage(this.image);
            // Draws the new icon at x = imageStep * index, so index 3 with step 16 lands at 48,
            // using the strip's height. The old pixels are drawn over, not cleared.
            g.DrawImageUnscaled(image, this.imageStep * index, 0, image.Width, this.image.Height);
            g.Dispose();
        }

        /// <summary>
        /// Appends image to the existing command images list.
        /// </summary>
        /// <param name="image">The image to append.</param>
        /// <returns>The index of the first image from the given image list in the current 
        /// command images list.</returns>
        [SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")]
        public int AppendImage(System.Drawing.Image image)
        {
            ((ICommandCollection)this).DelayedInit(true);
            if (0 == (this.flags & CommandFlags.IgnoreDirty))
            {
                this.flags |= CommandFlags.ImageDirty;
            }

            // Builds a wider bitmap holding the old strip followed by the new image. A 160-wide
            // strip with step 16 plus a 48-wide image yields 208 pixels and returns 10, the index
            // of the first appended icon.
            int width = this.image.Width, height = this.image.Height;
            int start = image.Width;
            Bitmap b = new Bitmap(width + start, height);
            
            Graphics g = Graphics.FromImage(b);
            g.DrawImageUnscaled(this.image, 0, 0, width, height);
            g.DrawImageUnscaled(image, width, 0, start, height);
            g.Dispose();
            // The old strip is disposed, so an Image reference obtained earlier from the Image
            // property can no longer be used.
            this.image.Dispose();
            this.image = b;

            // The painter gets the new strip; imageHeight is left unchanged.
            this.painter.SetImage(this.image, this.imageStep, this.imageHeight);

            return width / this.imageStep;
        }

        /// <summary>
        /// Get the image list used in command menus
        /// </summary>
        public System.Drawing.Image Image
        {
            get
            {
                return image;
            }
        }

        /// <summary>
        /// Add an array of commands to the current command collection
        /// </summary>
        /// <param name="items">The commands</param>
        public void AddRange(Command[] items)
        {
            // Grows once to the exact size, so the Add calls below do not reallocate.
            this.setCommandCount(this.commandsCount + items.Length);
            foreach (Command item in items)
                this.Add(item);
        }

        /// <summary>
        /// Add a command to the current command collection
        /// </summary>
        /// <param name="command">The command</param>
        public void Add(Command command)
        {
            // Grows by 10 slots when the array is full or not yet allocated; 10 used slots in a
            // 10-slot array become 20 slots.
            if (this.commands == null || this.commandsCount == this.commands.Length)
                this.setCommandCount(commandsCount + 10);
            this.commands[commandsCount] = command;
            // The command receives its collection and slot before the count moves on.
            command.AssignCollection(this, commandsCount);
            this.commandsCount++;
        }

        /// <summary>
        /// Copies the commands to an array.
        /// </summary>
        /// <param name="items">The destination array.</param>
        /// <param name="index">The index in the destination array where copying starts.</param>
        public void CopyTo(Command[] items, int index)
        {
            // This copies the used slots only, up to Count.
            Array.Copy(this.commands, 0, items, index, this.commandsCount);
        }

        /// <summary>
        /// Gets the count of commands.
        /// </summary>
        public int Count
        {
            get
            {
                return commandsCount;
            }
        }

        /// <summary>
        /// Command enumerator implementation
        /// </summary>
        /// <returns></returns>
        [SuppressMessage("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes")]
        IEnumerator IEnumerable.GetEnumerator()
        {
            return new CommandEnumerator(this);
        }

        void ICollection.CopyTo(Array array, int index)
        {
            // Copies raw slots, so commands never created by GetCommand arrive as null.
            Array.Copy(this.commands, 0, array, index, this.commandsCount);
        }

        bool ICollection.IsSynchronized
        {
            // Both of these members need the commands array to exist.
            get { return this.commands.IsSynchronized; }
        }

        object ICollection.SyncRoot
        {
            get { return this.commands.SyncRoot; }
        }

        /// <summary>
        /// InRange and OutOfRange tell Serialize where to start saving. InteractiveMask has the
        /// same value as Interactive.
        /// </summary>
        [Flags]
        internal enum CommandFlags
        {
            None = 0,
            InRange = 0x1,
            ImageDirty = 0x2,
            OutOfRange = 0x4,
            IgnoreDirty = 0x10,
            Interactive = 0x20,
            InteractiveMask = 0x20
        }
    }
}
