/*
 * Defines the flag values a persistence stream carries and the model of a toolbar or menu command.
 * PersFlags wraps one int and converts implicitly from ints and from the PersistFlags,
 * SerializationFlags and ObjFlags enums, so callers can mix those values with | and & and test
 * bits with IsFlag. Command holds a command's id, style, state, text and image index, and is its
 * own ISubCommandList over an ArrayList of sub-command ids. A command can be read from a
 * ResourceStore's binary reader, and its id and text go through IPersistable.Serialize.
 */
using System;
using System.Collections;
using System.IO;
using System.Resources;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// Flags of a persistence stream (reading or writing, XML or binary, template) with the
	/// object and serialization flags that callers test against them.
	/// </summary>
	public struct PersFlags
	{
		/// <summary>
		/// Every operator and conversion works on these raw bits, so the enums share one bit space:
		/// Load 0x1, Xml 0x2, Template 0x4, SimpleTypeNames 0x8, FullAssemblyName 0x10, UI 0x20 and
		/// 0x40 for DiscardDefaults.
		/// </summary>
		readonly int value;

		PersFlags(int value) { this.value = value; }

		public static readonly PersFlags None = new PersFlags(0);
		public static readonly PersFlags Load = new PersFlags((int)PersistFlags.Load);
		/// <summary>The named (XML) form.</summary>
		public static readonly PersFlags Serialize = new PersFlags((int)PersistFlags.Xml);
		public static readonly PersFlags SimpleTypeNames = new PersFlags(0x8);
		public static readonly PersFlags FullAssemblyName = new PersFlags(0x10);

		/// <summary>
		/// True when any bit of the flag is set; testing SerializationFlags.None is always false,
		/// since its value is 0.
		/// </summary>
		public bool IsFlag(SerializationFlags flag) { return (value & (int)flag) != 0; }

		public static implicit operator PersFlags(int v) { return new PersFlags(v); }
		public static implicit operator PersFlags(PersistFlags f) { return new PersFlags((int)f); }
		public static implicit operator PersFlags(SerializationFlags f) { return new PersFlags((int)f); }
		/// <summary>
		/// Only a value equal to DiscardDefaults maps to 0x40; every other ObjFlags value,
		/// including a combination with DiscardDefaults, becomes 0.
		/// </summary>
		public static implicit operator PersFlags(ObjFlags f) { return new PersFlags(f == ObjFlags.DiscardDefaults ? 0x40 : 0); }
		public static explicit operator int(PersFlags f) { return f.value; }
		public static PersFlags operator |(PersFlags a, PersFlags b) { return new PersFlags(a.value | b.value); }
		public static PersFlags operator &(PersFlags a, PersFlags b) { return new PersFlags(a.value & b.value); }
		public static PersFlags operator ~(PersFlags a) { return new PersFlags(~a.value); }
		public static bool operator ==(PersFlags a, PersFlags b) { return a.value == b.value; }
		public static bool operator !=(PersFlags a, PersFlags b) { return a.value != b.value; }
		/// <summary>
		/// Only a boxed PersFlags can be equal; a boxed int with the same bits is not.
		/// </summary>
		public override bool Equals(object obj) { return obj is PersFlags && ((PersFlags)obj).value == value; }
		public override int GetHashCode() { return value; }
		public override string ToString() { return value.ToString(System.Globalization.CultureInfo.InvariantCulture); }
	}

	/// <summary>What a persistence stream is doing.</summary>
	[Flags]
	public enum PersistFlags
	{
		None = 0,
		Load = 0x1,
		Xml = 0x2,
		Template = 0x4
	}

	/// <summary>What a stream is serialized for.</summary>
	[Flags]
	public enum SerializationFlags
	{
		None = 0,
		UI = 0x20
	}

	/// <summary>Where the command definitions are read from.</summary>
	public struct ResourceStore
	{
		public BinaryReader reader;
		public MemoryStream stream;
		public ResourceSet resources;
	}

	/// <summary>The ids of a command's sub-commands (its drop-down list), with the one selected.</summary>
	public interface ISubCommandList
	{
		int this[int index] { get; }
		int Count { get; }
		int SelectedIndex { get; set; }
		int IndexOf(int id);
		void Add(int id);
		void Clear();
		void InitSelector(int commandIndex);
		void Insert(int index, int id);
		void RemoveAt(int index);
		IEnumerator GetEnumerator();
		void AddRange(int[] ids);
	}

	/// <summary>A command of the chart's toolbar and menus: id, text, image, state, sub-commands.</summary>
	public class Command : ICommand, ISubCommandList, IPersistable
	{
		CommandCollection commands;
		readonly ArrayList subCommands = new ArrayList();

		public Command() { }
		public Command(int id) { ID = id; }
		public Command(CommandCollection commands) { this.commands = commands; }
		public Command(CommandCollection commands, int id, int position) { this.commands = commands; ID = id; Position = position; }

		/// <summary>Reads a command's definition from the command store.</summary>
		internal Command(CommandCollection commands, ref ResourceStore store, int position, int index, int firstId, int imageShift)
		{
			this.commands = commands;
			Position = position;
			// Ids follow the read order, for example firstId 100 and index 3 give 103.
			ID = firstId + index;
			// Each command takes two Int32 values (style, then image index) from the reader, so
			// commands must be built in stream order. Once the stream is used up, Style keeps its
			// default and ImageIndex is -1.
			if (store.reader != null && store.reader.BaseStream.Position < store.reader.BaseStream.Length) {
				Style = (CommandStyles)store.reader.ReadInt32();
				// The stored index is moved by imageShift: a stored 2 with a shift of 10 gives 12.
				ImageIndex = store.reader.ReadInt32() + imageShift;
			}
			else
				ImageIndex = -1;
		}

		/// <summary>
		/// Moves the command to another collection and position without touching its id, state or
		/// sub-commands.
		/// </summary>
		internal void AssignCollection(CommandCollection commands, int position)
		{
			this.commands = commands;
			Position = position;
		}

		public int ID { get; set; }
		public CommandStyles Style { get; set; }
		public CommandStates State { get; set; }
		public string Text { get; set; }
		public int ImageIndex { get; set; }
		public int ParentIndex { get; set; }
		public int Position { get; set; }
		public ISubCommandList SubCommands { get { return this; } }
		ICommandCollection ICommand.Commands { get { return commands; } }

		/// <summary>
		/// Checked and Enabled are views over State bits. Enabled is inverted: it reads true while
		/// the Disabled bit is clear.
		/// </summary>
		public bool Checked
		{
			get { return (State & CommandStates.Checked) != 0; }
			set { State = value ? State | CommandStates.Checked : State & ~CommandStates.Checked; }
		}

		public bool Visible { get; set; } = true;

		public bool Enabled
		{
			get { return (State & CommandStates.Disabled) == 0; }
			set { State = value ? State & ~CommandStates.Disabled : State | CommandStates.Disabled; }
		}

		/// <summary>
		/// Ids are stored boxed as ints and unboxed here, so every entry must be an int;
		/// Add(CommandId) casts before adding for that reason.
		/// </summary>
		int ISubCommandList.this[int index] { get { return (int)subCommands[index]; } }
		int ISubCommandList.Count { get { return subCommands.Count; } }
		/// <summary>
		/// SelectedIndex is not checked against the sub-command count. InitSelector sets it to 0
		/// whatever commandIndex it is given.
		/// </summary>
		public int SelectedIndex { get; set; }
		/// <summary>
		/// ArrayList compares with Equals, so the boxed id is found by value.
		/// </summary>
		int ISubCommandList.IndexOf(int id) { return subCommands.IndexOf(id); }
		public void Add(int id) { subCommands.Add(id); }
		public void Add(CommandId id) { subCommands.Add((int)id); }
		public void Clear() { subCommands.Clear(); }
		void ISubCommandList.InitSelector(int commandIndex) { SelectedIndex = 0; }
		void ISubCommandList.Insert(int index, int id) { subCommands.Insert(index, id); }
		void ISubCommandList.RemoveAt(int index) { subCommands.RemoveAt(index); }
		IEnumerator ISubCommandList.GetEnumerator() { return subCommands.GetEnumerator(); }
		public void AddRange(int[] ids) { subCommands.AddRange(ids); }

		/// <summary>
		/// The same code both reads and writes, because each Serialize call takes a ref and the
		/// result is copied back; saving is not consulted. Only ID (default 0) and Text are
		/// persisted.
		/// </summary>
		void IPersistable.Serialize(bool saving, IPersistBase pb)
		{
			int id = ID;
			pb.Serialize("ID", ref id, 0);
			ID = id;
			string text = Text;
			pb.Serialize("Text", ref text);
			Text = text;
		}
	}
}
