/*
 * Reads saved chart settings back from a tree of named nodes. PersistenceBase holds the stream's
 * flags, file contents, version and culture. Persistence turns the text found under a name into
 * typed values, and a name that is absent gives the default. It steps into child elements by
 * pushing the current node on a stack when one is opened and popping it when it is closed, so each
 * successful OpenElement needs exactly one CloseElement. Object reads create the instance from its
 * saved type when needed, let IPersistable members read themselves, then read ITEM children into
 * lists. Node access is left to the format's subclass.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Reflection;

namespace DravoTec.WinForms.Internal
{
	/// <summary>
	/// What every persistence stream shares: its flags, the file's contents and version, its
	/// culture, and elements (a stream that has no element structure opens them all).
	/// </summary>
	internal abstract class PersistenceBase
	{
		internal PersFlags m_flags;
		int fileContents, fileVersion;
		CultureInfo culture = CultureInfo.InvariantCulture;

		public PersFlags Flags { get { return m_flags; } set { m_flags = value; } }
		public int FileContents { get { return fileContents; } set { fileContents = value; } }
		public int FileVersion { get { return fileVersion; } set { fileVersion = value; } }
		/// <summary>
		/// A null culture becomes the invariant culture, so Culture is never null.
		/// </summary>
		public CultureInfo Culture { get { return culture; } set { culture = value ?? CultureInfo.InvariantCulture; } }
		public EventHandler CreateObjectDelegate { get; set; }
		/// <summary>
		/// In the base class every element opens and closing does nothing, so all values are read
		/// at one level. Persistence overrides both.
		/// </summary>
		public virtual bool OpenElement(string elmName) { return true; }
		public virtual void CloseElement() { }
	}

	/// <summary>
	/// Reads what a writer saved: values are looked up by element name under the current node
	/// (the node walk is left to the format's subclass), missing values take their defaults.
	/// </summary>
	internal abstract class Persistence : PersistenceBase
	{
		/// <summary>
		/// Holds the node that was current before each successful OpenElement; CloseElement pops it
		/// back.
		/// </summary>
		readonly Stack nodes = new Stack();
		/// <summary>
		/// Grows with each nested flattened object and is restored once that object has been read.
		/// </summary>
		string prefix;

		protected Persistence(object source, CultureInfo c)
		{
			Culture = c ?? CultureInfo.InvariantCulture;
		}

		/// <summary>The name prefix of the flattened object being read, or null.</summary>
		protected string GetValue() { return prefix; }
		protected CultureInfo GetCulture() { return Culture; }

		/// <summary>
		/// Implementations must return the node that was current, because OpenElement and ReadItems
		/// put it back later.
		/// </summary>
		protected abstract object SwapCurrentNode(object obj);
		protected abstract void SetCurrentNode(object obj);
		protected abstract string GetNodeName(object obj);
		protected abstract string ReadText(string name);
		protected abstract string GetAttributeValue(string name);
		protected abstract IEnumerable GetEnumerator();
		protected abstract object FindChildValue(string name);
		protected abstract void ReleaseNode(object items);

		public bool Serialize(string name, ref bool val, bool defaultValue)
		{
			string s = ReadText(name);
			// A missing name gives the default and false. bool.Parse ignores case, and any text
			// other than true or false throws.
			val = s == null ? defaultValue : bool.Parse(s);
			return s != null;
		}

		public bool Serialize(string name, ref int val, int defaultValue)
		{
			string s = ReadText(name);
			// Parsed in the stream's culture. Malformed or out-of-range text throws.
			val = s == null ? defaultValue : int.Parse(s, Culture);
			return s != null;
		}

		public bool Serialize(string name, ref short val, short defaultValue)
		{
			string s = ReadText(name);
			val = s == null ? defaultValue : short.Parse(s, Culture);
			return s != null;
		}

		public bool Serialize(string name, ref double val, double defaultValue)
		{
			string s = ReadText(name);
			// The culture decides the separators. "1,5" reads as 1.5 in a culture with a comma
			// decimal, but as 15 in the invariant culture, where the comma is a thousands
			// separator.
			val = s == null ? defaultValue : double.Parse(s, Culture);
			return s != null;
		}

		public bool Serialize(string name, ref float val, float defaultValue)
		{
			string s = ReadText(name);
			val = s == null ? defaultValue : float.Parse(s, Culture);
			return s != null;
		}

		public bool Serialize(string name, ref string val)
		{
			string s = ReadText(name);
			// A missing name overwrites val with null; this overload takes no default.
			val = s;
			return s != null;
		}

		public bool Serialize(string name, ref Color val)
		{
			string s = ReadText(name);
			// Example: "#FF0000FF" parses as hex to alpha FF, red 0, green 0, blue FF. Any text
			// without '#' goes to Color.FromName.
			if (s == null) {
				val = Color.Empty;
				return false;
			}
			// The writer saves unnamed colours as "#" and their ARGB in hex.
			val = s.StartsWith("#") ? Color.FromArgb(int.Parse(s.Substring(1), NumberStyles.HexNumber, CultureInfo.InvariantCulture)) : Color.FromName(s);
			return true;
		}

		public bool Serialize(string name, ref Point val)
		{
			string s = ReadText(name);
			if (s == null) {
				val = Point.Empty;
				return false;
			}
			// Point.ToString gives "{X=1,Y=2}".
			string[] parts = s.Trim('{', '}').Split(',');
			// "{X=1,Y=2}" is trimmed to "X=1,Y=2", split into "X=1" and "Y=2", and each is read
			// after its '=', giving (1,2). A part with no '=' is parsed whole. Only the invariant
			// culture is used.
			val = new Point(int.Parse(parts[0].Substring(parts[0].IndexOf('=') + 1), CultureInfo.InvariantCulture),
				int.Parse(parts[1].Substring(parts[1].IndexOf('=') + 1), CultureInfo.InvariantCulture));
			return true;
		}

		public bool Serialize(string name, ref Image val)
		{
			return false;
		}

		public bool Serialize(string name, ref Font font)
		{
			// The font is a child element; if it is absent, font is left as it was and false is
			// returned.
			if (!OpenElement(name))
				return false;
			// Omitted properties take the writer's defaults: Arial, 8 points, no styles.
			string fontName = null; double size = 0; bool bold = false, italic = false, underline = false, strikeout = false;
			Serialize("Name", ref fontName);
			Serialize("Size", ref size, 8.0);
			Serialize("Bold", ref bold, false);
			Serialize("Italic", ref italic, false);
			Serialize("Underline", ref underline, false);
			Serialize("Strikeout", ref strikeout, false);
			// The element is closed before the Font is built, so a constructor exception (for
			// example a saved size of 0) leaves the node stack balanced.
			CloseElement();
			// Each flag adds its bit; for example, Bold and Underline give Bold|Underline.
			FontStyle style = (bold ? FontStyle.Bold : 0) | (italic ? FontStyle.Italic : 0) | (underline ? FontStyle.Underline : 0) | (strikeout ? FontStyle.Strikeout : 0);
			font = new Font(fontName ?? "Arial", (float)size, style);
			return true;
		}

		public Enum Serialize(string name, Enum enm, Enum defaultValue)
		{
			string s = ReadText(name);
			if (s == null)
				return defaultValue;
			// Spaces become commas, so a flags value saved as "Bold Italic" parses as
			// "Bold,Italic", ignoring case. The enum type comes from defaultValue, or from enm
			// when the default is null. A missing name returns defaultValue, not enm.
			return (Enum)Enum.Parse((defaultValue ?? enm).GetType(), s.Replace(' ', ','), true);
		}

		public bool CanSerialize(string objName)
		{
			// Checks that the child exists without making it current.
			return FindChildValue(objName) != null;
		}

		public override bool OpenElement(string elmName)
		{
			object child = FindChildValue(elmName);
			// On failure nothing is pushed, so the caller must not call CloseElement.
			if (child == null)
				return false;
			nodes.Push(SwapCurrentNode(child));
			return true;
		}

		public override void CloseElement()
		{
			SetCurrentNode(nodes.Pop());
		}

		/// <summary>Reads an object: its own members, then its items when it is a collection.</summary>
		public object Serialize(string name, object obj, string className, ObjFlags objFlags)
		{
			// Flatten and NoTag both read members at the current level without opening an element.
			bool flatten = (objFlags & (ObjFlags.Flatten | ObjFlags.NoTag)) != 0;
			string savedPrefix = prefix;
			if (name != null && !flatten) {
				if (!OpenElement(name))
					return obj;
			}
			else if (name != null && (objFlags & ObjFlags.Flatten) != 0)
				prefix = prefix == null ? name : prefix + name;
			try {
				if (obj == null)
					obj = CreateObject(GetAttributeValue("type") ?? className, GetAttributeValue("assembly"));
				if (obj == null)
					return null;
				IPersistable p = obj as IPersistable;
				if (p != null)
					p.Serialize(false, (IPersistBase)this);
				// Collection items are read after the object's own members.
				if ((objFlags & (ObjFlags.Collection | ObjFlags.Indexed)) != 0)
					ReadItems(obj);
			}
			finally {
				// Runs even on exceptions and on the early null return, so the prefix and the node
				// stack are always restored.
				prefix = savedPrefix;
				if (name != null && !flatten)
					CloseElement();
			}
			return obj;
		}

		int[] ReadIndexes(string[] names, int count)
		{
			int[] indices = new int[count];
			for (int n = 0; n < count; n++)
				indices[n] = int.Parse(GetAttributeValue(names[n]) ?? "0", CultureInfo.InvariantCulture);
			return indices;
		}

		void ReadItems(object obj)
		{
			IList list = obj as IList;
			IListPersist listPersist = obj as IListPersist;
			string[] indexNames = null;
			int indexCount = listPersist != null ? listPersist.GetIndexes(out indexNames) : 0;
			ArrayList nodesRead = new ArrayList();
			// Children are copied first, so that swapping the current node while reading items
			// does not affect the walk.
			foreach (object node in GetEnumerator())
				nodesRead.Add(node);
			foreach (object node in nodesRead) {
				// Children not named ITEM, in any case, are skipped.
				if (string.Compare(GetNodeName(node), "ITEM", true, CultureInfo.InvariantCulture) != 0)
					continue;
				object saved = SwapCurrentNode(node);
				try {
					object item = null;
					bool inPlace = false;
					string type = GetAttributeValue("type");
					if (type != null)
						item = CreateObject(type, GetAttributeValue("assembly"));
					else if (listPersist != null) {
						// The list hands out the item at the index; it is already in place.
						item = listPersist.ItemFromIndex(ReadIndexes(indexNames, indexCount));
						// True only when the list itself supplied the item, so it is not set
						// again.
						inPlace = item != null;
					}
					IPersistable p = item as IPersistable;
					if (p != null)
						p.Serialize(false, (IPersistBase)this);
					else if (item == null)
						item = ReadText(null);
					if (listPersist != null) {
						if (!inPlace)
							listPersist.SetItem(ReadIndexes(indexNames, indexCount), item);
					}
					else if (list != null) {
						string index = GetAttributeValue("index");
						// With no index the item is appended. An index below Count replaces that
						// item; any higher index appends. For example, with Count 3, index 1
						// replaces and index 7 becomes the fourth item. When obj is neither kind
						// of list, the item is read and dropped.
						int i = index == null ? list.Count : int.Parse(index, CultureInfo.InvariantCulture);
						if (i < list.Count)
							list[i] = item;
						else
							list.Add(item);
					}
				}
				finally {
					// Puts back the node that was current before this ITEM, even when reading it
					// throws.
					SetCurrentNode(saved);
				}
			}
			ReleaseNode(nodesRead);
		}

		static object CreateObject(string typeName, string assemblyName)
		{
			if (typeName == null)
				return null;
			// Class names may be given without their namespace (the chart's own classes).
			Assembly own = typeof(Persistence).Assembly;
			// Lookup order: Type.GetType, then this assembly with the name as given, then the name
			// with either chart namespace put in front.
			Type t = Type.GetType(typeName) ?? own.GetType(typeName) ?? own.GetType("DravoTec.WinForms." + typeName) ?? own.GetType("DravoTec.WinForms.Internal." + typeName);
			if (t == null && assemblyName != null) {
				try {
					// The named assembly is tried only when every earlier lookup fails. Only
					// IOException, which includes file-not-found and load failures, is caught;
					// other errors propagate.
					t = Assembly.Load(assemblyName).GetType(typeName);
				}
				catch (System.IO.IOException) {
				}
			}
			// nonPublic true allows non-public parameterless constructors; a type with no
			// parameterless constructor throws MissingMethodException.
			return t == null ? null : Activator.CreateInstance(t, true);
		}
	}
}
