/*
 * Reads and writes a tree of persisted settings as XML. The reader loads the whole stream into an
 * XmlDocument and serves the Persistence base class's hooks by moving a current-node pointer over
 * that DOM. The writer writes text straight to a UTF-8 StreamWriter, but keeps each opening tag in
 * a buffer until some value beneath it is written, so elements with no non-default values leave no
 * trace. A writer session is Start, then Serialize, OpenElement and CloseElement calls in nested
 * pairs, then Dispose to close the root.
 */
using System;
using System.Reflection;
using System.ComponentModel;
using System.Collections.ObjectModel;
using System.Xml;
using System.Xml.XPath;
using System.Collections;
using System.IO;
using DravoTec.WinForms.Internal;


namespace DravoTec.WinForms {
    /// <summary>
    /// Walks the child nodes of one node by position. GetEnumerator returns this same instance, so
    /// one foreach uses it up, and a second pass yields nothing unless Reset is called.
    /// </summary>
    internal sealed class XmlNodeEnumerator:IEnumerator, IEnumerable {
        
        
        private XmlNodeList _items ;
        
        private int _position ;
        
        public XmlNodeEnumerator(XmlNode node) {
            // -1 puts the cursor before the first child, so the first MoveNext moves to index 0.
            _position = -1;
            _items = node.ChildNodes;
        }
        
        #region "S.CS System.Collections.IEnumerator"
        object IEnumerator.Current {
            get { return (_items[_position]); }
        }
        
        bool IEnumerator.MoveNext() {
            _position = (_position + 1);
            return (_position < _items.Count);
        }
        
        void IEnumerator.Reset() {
            _position = -1;
        }
        
        IEnumerator IEnumerable.GetEnumerator() {
            return this;
        }
        
        #endregion
    }
    /// <summary>
    /// Base-class hooks that resolve names and text against the current DOM node; callers move that
    /// node with SetCurrentNode or SwapCurrentNode.
    /// </summary>
    internal sealed class XmlPersistReader: Persistence, DravoTec.WinForms.Internal.IPersistBase {
        
        private XmlDocument _xmlDoc;
        
        private XmlNode _curNode;
        
        public XmlPersistReader(System.IO.Stream reader, object source, System.Globalization.CultureInfo c):base(source, c) {
            XmlDocument doc = new XmlDocument();
            // A null resolver stops Load from fetching external DTDs or entities.
            doc.XmlResolver = null;
            try {
                doc.Load(reader);
                _curNode = doc.DocumentElement;
            }
            catch (XmlException) {
                doc = null;
            }
            _xmlDoc = doc;
        }
        
        #region "S.CS Persistence"
        /// <summary>
        /// Hands back the previous node so the caller can restore it after visiting a child.
        /// </summary>
        protected override object SwapCurrentNode(object obj) {
            XmlNode n = _curNode;
            _curNode = (XmlNode)obj;
            return n;
        }
        
        protected override void SetCurrentNode(object obj) {
            _curNode = (XmlNode)obj;
        }
        
        protected override string GetNodeName(object obj) {
            return ((XmlNode)(obj)).Name;
        }
        
        /// <summary>
        /// A null name reads the current node's own text; otherwise the named child's text is read,
        /// or null when that child is absent. Trimming strips the tabs and line breaks the writer
        /// puts around values.
        /// </summary>
        protected override string ReadText(string name) {
            XmlNode n = _curNode;
            if (name != null) {
                n = (XmlNode)FindChildValue(name);
                if (n == null) {
                    return null;
                }
            }
            return (n.InnerText.Trim());
        }
        
        protected override string GetAttributeValue(string name) {
            XmlAttribute n = this._curNode.Attributes[name];
            if ((n != null)) {
                return n.Value;
            }
            else {
                return null;
            }
        }
        
        protected override IEnumerable GetEnumerator() {
            return new XmlNodeEnumerator(_curNode);
        }
        
        /// <summary>
        /// The lookup name is whatever GetValue returns followed by name, or name alone when
        /// GetValue gives null. Only direct children are compared, case-insensitively under the
        /// culture, and the first match wins. Example: if GetValue gives "BORDER" and name is
        /// "Width", a child &lt;BORDERWIDTH&gt; matches.
        /// </summary>
        protected override object FindChildValue(string name) {
            if ((_xmlDoc == null)) {
                return null;
            }
            string objName = GetValue();
            if (objName == null) {
                objName = name;
            }
            else {
                objName += name;
            }
            foreach (XmlNode curNode in _curNode) {
                if ((string.Compare(objName, curNode.Name, true, GetCulture()) == 0)) {
                    return curNode;
                }
            }
            return null;
        }
        
        /// <summary>
        /// DOM nodes hold nothing to release, so this is a no-op.
        /// </summary>
        protected override void ReleaseNode(object items) {
        }
        #endregion
    }
    internal sealed class XmlPersistWriter: IPersistBase {
        
        private TextWriter _writer;
        
        private PersFlags _flags;
        
        /// <summary>
        /// Only stored and returned through the interface; writing never reads it, and the same
        /// holds for _fileVersion.
        /// </summary>
        private int _fileContents;

        /// <summary>
        /// Concatenated element names of the Flatten objects being written, put before every value
        /// element name by SaveAttribute; null outside a flattened object.
        /// </summary>
        private string _prefix;

        private int _fileVersion;
        
        private System.Globalization.CultureInfo _culture;
        
        private string _name;
        
        /// <summary>
        /// Opening tags, with their tabs, that are open but not yet written. SaveAttribute flushes
        /// them, and closing an element with nothing written cuts its tag back out.
        /// </summary>
        private System.Text.StringBuilder _content;
        
        private int _indent;
        
        /// <summary>
        /// Matches each open element with its markup, so closing knows the tag name and how many
        /// characters to remove.
        /// </summary>
        private ElementStack _stack;
        
        public XmlPersistWriter(System.IO.Stream textWriter, System.Globalization.CultureInfo c, PersFlags flags) {
            _writer = new StreamWriter(textWriter, System.Text.Encoding.UTF8);
            // The Serialize flag is always set, whatever the caller passes.
            this._flags = PersFlags.Serialize | flags;
            _content = new System.Text.StringBuilder(256);
            // Numbers are formatted and element names upper-cased with this culture; null means
            // the current culture.
            _culture = ((c == null) ? System.Globalization.CultureInfo.CurrentCulture : c);
            
            #region "S.CS _stack"
            _stack = new ElementStack();
            #endregion
        }
        
        /// <summary>
        /// Must come first. The root tag is written directly rather than buffered, so the root
        /// appears even when nothing else does. The obj and flags arguments are not read.
        /// </summary>
        public bool Start(object obj, string strName, PersFlags flags) {
            _name = strName;
            _writer.WriteLine("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
            _writer.WriteLine("<{0}>", _name);
            _indent += 1;
            _stack.Clear();
            return (true);
        }
        
        private void WriteLine(string fmt, params object[] p) {
            System.Text.StringBuilder indentText = new System.Text.StringBuilder();
            indentText.Append('\t', _indent);
            _writer.Write(indentText);
            // With no arguments the text is written verbatim, so preformatted values containing
            // braces are not parsed as format placeholders.
            if (p.Length == 0) {
                _writer.WriteLine(fmt);
            }
            else {
                _writer.WriteLine(fmt, p);
            }
        }
        
        /// <summary>
        /// Writes nothing and returns false when the value is null or Equals the default; otherwise
        /// writes one line and returns true.
        /// </summary>
        private bool SaveAttribute(string name, object val, object defaultValue) {
            if ((val == null) || val.Equals(defaultValue)) {
                return false;
            }
            // Writes the pending ancestor tags first, so they come before this value.
            this.Flush();
            if ((name == null)) {
                // A null name writes the bare text as a line, which collection items use.
                WriteLine(String.Format(_culture, "{0}", System.Security.SecurityElement.Escape(val.ToString())));
            }
            else {
                // Example: _prefix "BORDER", name "Width", value 2 gives
                // <BORDERWIDTH>2</BORDERWIDTH>. The value is XML-escaped, and the name is
                // upper-cased and prefixed.
                WriteLine(String.Format(_culture, "<{2}{0}>{1}</{2}{0}>", name.ToUpper(_culture), System.Security.SecurityElement.Escape(val.ToString()), _prefix));
            }
            return true;
        }
        
        private void Flush() {
            while ((_content.Length != 0)) {
                _writer.Write(_content);
                _content.Length = 0;
            }
        }
        
        /// <summary>
        /// The comparison with the default is a boxed Equals, so a value equal to its default
        /// writes nothing.
        /// </summary>
        public bool Serialize(string name, ref bool val, bool defaultValue) {
            return (SaveAttribute(name, val, defaultValue));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref int val, int defaultValue) {
            return (SaveAttribute(name, val, defaultValue));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref short val, short defaultValue) {
            return (SaveAttribute(name, val, defaultValue));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref double val, double defaultValue) {
            return (SaveAttribute(name, val, defaultValue));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref float val, float defaultValue) {
            return (SaveAttribute(name, val, defaultValue));
        }
        
        public bool Serialize(string name, ref string val) {
            return (SaveAttribute(name, val, null));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref System.Drawing.Color val) {
            if (val.IsEmpty) {
                return (false);
            }
            // An unnamed color is written as "#" plus its Name, which for such colors is its ARGB
            // in hex; a named color is written by name.
            if (!val.IsNamedColor) {
                return (SaveAttribute(name, "#" + val.Name, null));
            }
            return (SaveAttribute(name, val.Name, null));
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref System.Drawing.Point val) {
            // Point.Empty (0,0) is skipped; other points are written in Point.ToString form, e.g.
            // {X=3,Y=4}.
            return ((!val.IsEmpty) && SaveAttribute(name, val.ToString(), null));
        }
        
        /// <summary>
        /// Images are never written.
        /// </summary>
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref System.Drawing.Image val) {
            return (false);
        }
        
        bool DravoTec.WinForms.Internal.IPersistBase.Serialize(string name, ref System.Drawing.Font font) {
            if (font == null) {
                return (false);
            }
            // Remembers the buffer length, so the font's opening tag can be cut off if every
            // property matches its default.
            int start = _content.Length;
            string fontName = String.Empty;
            // Buffers the tabs at the current depth and then deepens it, so the property lines
            // indent under the font tag.
            this._content.Append('\t', _indent++);
            fontName = name.ToUpper(this._culture);
            _content.Append(string.Format(this._culture, "<{0}>\r\n", fontName));
            string Name = font.Name;
            float Size = font.Size;
            bool Bold = font.Bold;
            bool Italic = font.Italic;
            bool Underline = font.Underline;
            bool Strikeout = font.Strikeout;
            // Properties equal to Arial, 8 points and no styles are not written. Size is cast to
            // double because a boxed float never Equals the boxed double 8.0.
            SaveAttribute("Name", Name, "Arial");
            SaveAttribute("Size", (double)Size, 8.0);
            SaveAttribute("Bold", Bold, false);
            SaveAttribute("Italic", Italic, false);
            SaveAttribute("Underline", Underline, false);
            SaveAttribute("Strikeout", Strikeout, false);
            _indent -= 1;
            // A non-empty buffer means no property flushed it, so the font tag is dropped.
            // Otherwise the tag was written and now gets its closing tag. The method returns true
            // either way.
            if (_content.Length != 0) {
                _content.Length = start;
            }
            else {
                WriteLine("</{0}>", fontName);
            }
            return (true);
        }
        
        /// <summary>
        /// The value is returned unchanged; writing never alters it.
        /// </summary>
        public Enum SerializeEnum(string name,Enum val,Enum defaultValue) {
            SaveAttribute(name, val, defaultValue);
            return (val);
        }
        
        Enum IPersistBase.Serialize(string name, Enum enm, Enum defaultValue) {
            return (SerializeEnum(name, enm, defaultValue));
        }
        
        public object Serialize(string name, object obj, string className, DravoTec.WinForms.Internal.ObjFlags objFlags) {
            return (Serialize(name, obj, className, (string)null, objFlags));
        }
        
        DravoTec.WinForms.Internal.PersFlags DravoTec.WinForms.Internal.IPersistBase.Flags{
            get {
                return this._flags;
            }
            set {
                this._flags = value;
            }
        }
        
        int DravoTec.WinForms.Internal.IPersistBase.FileContents{
            get {
                return this._fileContents;
            }
            set {
                this._fileContents = value;
            }
        }

        int DravoTec.WinForms.Internal.IPersistBase.FileVersion {
            get {
                return _fileVersion;
            }
            set {
                _fileVersion = value;
            }
        }

        System.Globalization.CultureInfo IPersistBase.Culture{
            get {
                return this._culture;
            }
            set {
                this._culture = value;
            }
        }
        
        /// <summary>
        /// Closes the root tag opened by Start and flushes the writer; tags still pending in
        /// _content are not written. The underlying stream is not closed here.
        /// </summary>
        public void Dispose() {
            this._indent -= 1;
            this._writer.WriteLine("</{0}>", this._name);
            this._writer.Flush();
        }
        
        public bool CanSerialize(string objName) {
            return (true);
        }
        
        /// <summary>
        /// No object-creation callback: the getter gives null and the setter ignores its value.
        /// </summary>
        System.EventHandler DravoTec.WinForms.Internal.IPersistBase.CreateObjectDelegate
        {
            get{
                return null;
            }
            set
            {
            }
        }
        
        public bool OpenElement(string elmName) {
            return (DoOpenElement(elmName, string.Empty));
        }
        
        /// <summary>
        /// The name is upper-cased with the current culture, not _culture. elmContent is attribute
        /// text that starts with a space. The tag goes into the buffer, not the writer.
        /// </summary>
        private bool DoOpenElement(string elmName, string elmContent) {
            if ((elmContent == null)) {
                elmContent = string.Empty;
            }
            elmName = elmName.ToUpper();
            this._content.Append('\t', this._indent++);
            string strBuf = string.Format(_culture, "<{0}{1}>\r\n", elmName, elmContent);
            _content.Append(strBuf);
            // The markup is stored without its tabs; DoCloseElement adds the tab count back when
            // cutting.
            _stack.Push(new ElementRecord(elmName, strBuf));
            
            return (true);
        }
        
        public void CloseElement() {
            this.DoCloseElement(true);
        }
        
        /// <summary>
        /// Returns true when markup for the element was written and false when the element was
        /// dropped. bSave true means an element with no content is dropped; false means it is
        /// written as a self-closing tag.
        /// </summary>
        private bool DoCloseElement(bool bSave) {
            ElementRecord kv = _stack.Pop();
            --this._indent;
            // An empty buffer means a value flushed this element's opening tag, so a closing tag
            // is written at the restored depth.
            if ((this._content.Length == 0)) {
                WriteLine("</{0}>", kv.Name);
                return true;
            }
            if (bSave) {
                // After the decrement, _indent equals the number of tabs buffered at open. Those
                // tabs and the markup are at the very end of the buffer, because inner pending
                // tags were removed first. Example: depth 2 and "<A>\r\n" (5 chars) removes 7
                // characters.
                this._content.Length -= (kv.Markup.Length + this._indent);
                return false;
            }
            // Length-3 is the '>' before "\r\n", so "<ITEM index=\"0\">\r\n" becomes "<ITEM
            // index=\"0\"/>\r\n". The flush then writes it along with any pending ancestor tags.
            this._content.Insert((this._content.Length - 3), '/');
            Flush();
            return true;
        }
        
        /// <summary>
        /// Returns val, or null without writing anything when val is null.
        /// </summary>
        private object Serialize(string elmName, object val, string objType, string attributes, DravoTec.WinForms.Internal.ObjFlags objFlags) {
            if ((val == null)) {
                return null;
            }
            bool opened = false;
            if (elmName != null) {
                elmName = elmName.ToUpper(_culture);
            }
            // With Flatten or NoTag, or with no name, no element is opened and members are written
            // at the current level.
            if ((elmName != null) && ((objFlags & (DravoTec.WinForms.Internal.ObjFlags.Flatten | DravoTec.WinForms.Internal.ObjFlags.NoTag)) == 0)) {
                string strBuf = (attributes != null) ? attributes : string.Empty;
                // A type attribute is added only when objType is null and NoType is unset; passing
                // a type name leaves it out.
                if ((objType == null) && ((objFlags & DravoTec.WinForms.Internal.ObjFlags.NoType) == 0)) {
                    Type t = val.GetType();
                    objType = t.ToString();
                    Assembly assemb = t.Assembly;
                    // The assembly attribute is added only with WithAssembly, and only when the
                    // value's type lives outside this writer's assembly.
                    if (((objFlags & DravoTec.WinForms.Internal.ObjFlags.WithAssembly) != 0) && ((object)assemb != (object)GetType().Assembly)) {
                        strBuf += string.Format(_culture, " type=\"{0}\" assembly=\"{1}\"", objType, GetAssemblyName(assemb));
                    }
                    else {
                        strBuf += string.Format(_culture, " type=\"{0}\"", (objType));
                    }
                }
                DoOpenElement(elmName, strBuf);
                opened = true;
            }
            DravoTec.WinForms.Internal.IPersistable o = val as DravoTec.WinForms.Internal.IPersistable;
            if ((o != null)) {
                string prefix = null;
                // Flatten adds the element name to _prefix, so members come out as <PREFIXMEMBER>,
                // e.g. <BORDERWIDTH>. The old prefix is restored afterwards.
                if ((objFlags & DravoTec.WinForms.Internal.ObjFlags.Flatten) != 0) {
                    prefix = _prefix;
                    if (_prefix == null) {
                        _prefix = elmName;
                    }
                    else {
                        _prefix += elmName;
                    }
                }
                o.Serialize(true, this);
                if ((objFlags & DravoTec.WinForms.Internal.ObjFlags.Flatten) != 0) {
                    _prefix = prefix;
                }
            }
            // Collection items are written as ITEM children inside the element opened above.
            if ((objFlags & (DravoTec.WinForms.Internal.ObjFlags.Collection | DravoTec.WinForms.Internal.ObjFlags.Indexed)) != 0) {
                Serialize(val, objFlags);
            }
            if (opened) {
                // Elements given caller attributes, or written with WithAssembly, stay as
                // self-closing tags when empty; all others vanish. An added type attribute does
                // not count, because only the attributes parameter is tested.
                bool empty = ((objFlags & DravoTec.WinForms.Internal.ObjFlags.WithAssembly) != 0) ? false : string.IsNullOrEmpty(attributes);
                DoCloseElement(empty);
            }
            return (val);
        }
        
        private void Serialize(object obj, DravoTec.WinForms.Internal.ObjFlags objFlags) {
            System.Collections.IEnumerable ie = obj as System.Collections.IEnumerable;
            DravoTec.WinForms.Internal.IListPersist list = obj as DravoTec.WinForms.Internal.IListPersist;
            DravoTec.WinForms.Internal.ObjFlags flags = 0;
            // Items carry no type attribute unless TypedItems is set, and they inherit no other
            // flags from the collection.
            if ((objFlags & DravoTec.WinForms.Internal.ObjFlags.TypedItems) == 0) {
                flags = DravoTec.WinForms.Internal.ObjFlags.NoType;
            }
            if ((ie == null)) {
                return;
            }
            string[] attrName = null;
            int attrsCount = 0;
            if ((list != null)) {
                // Returns the names of the index attributes written on each item and how many
                // there are.
                attrsCount = list.GetIndexes(out attrName);
            }
            int i = 0;
            System.Collections.IEnumerator er = ie.GetEnumerator();
            try {
                while ((er.MoveNext())) {
                    object o = er.Current;
                    // A null item is skipped, but the counter still advances, so later index
                    // attributes match positions.
                    if (o == null) {
                        i = (i + 1);
                        continue;
                    }
                    object name = o;
                    Type type = o.GetType();
                    System.Text.StringBuilder attrs = new System.Text.StringBuilder();
                    if ((list != null)) {
                        int[] indexes;
                        // Supplies the item's index values and the value actually written. If
                        // indexes comes back null, every attribute falls back to the item's
                        // position.
                        list.EnumeratedItemToIndex(o, out indexes, out name);
                        for (int n = 0; n < attrsCount; n++) {
                            int value = (indexes != null) ? indexes[n] : i;
                            attrs.Append(string.Format(this._culture, " {0}=\"{1}\"", attrName[n], value));
                        }
                        this.Serialize("ITEM", name, (string)null, attrs.ToString(), flags);
                    }
                    else {
                        if ((objFlags & DravoTec.WinForms.Internal.ObjFlags.Indexed) != 0) {
                            attrs.Append(string.Format(this._culture, " index=\"{0}\"", i));
                        }
                        // A simple value is converted to text with the culture and closed with
                        // bSave false, so each such item appears. When the converted value is
                        // null, the item is a self-closing tag.
                        if (AssemblyNameFormatter.IsSimpleType(type)) {
                            System.ComponentModel.TypeConverter tc = System.ComponentModel.TypeDescriptor.GetConverter(type);
                            this.DoOpenElement("ITEM", attrs.ToString());
                            this.SaveAttribute(null, tc.ConvertTo(null, this._culture, name, typeof(string)), null);
                            DoCloseElement(false);
                        }
                        else {
                            this.Serialize("ITEM", name, (string)null, attrs.ToString(), flags);
                        }
                    }
                    i = (i + 1);
                }
            }
            finally {
                // Disposes the enumerator as a foreach would.
                IDisposable disposable = er as IDisposable;
                if (disposable != null) {
                    disposable.Dispose();
                }
            }
        }
        
        private string GetAssemblyName(System.Reflection.Assembly a) {
            return AssemblyNameFormatter.GetAssemblyName(a, (_flags & PersFlags.FullAssemblyName) != 0);
        }

        /// <summary>
        /// A typed wrapper over a non-generic Stack. Pop on an empty stack throws
        /// InvalidOperationException, so a CloseElement without a matching open throws.
        /// </summary>
        private class ElementStack {

            private Stack _items;

            public ElementStack() {
                _items = new Stack();
            }

            public void Push(ElementRecord record) {
                _items.Push(record);
            }

            public ElementRecord Pop() {
                return (ElementRecord)_items.Pop();
            }

            public void Clear() {
                _items.Clear();
            }
        }

        /// <summary>
        /// Name is the upper-cased tag name; Markup is the buffered opening line without tabs.
        /// </summary>
        private class ElementRecord {

            public string Name;

            public string Markup;

            public ElementRecord(string name, string markup) {
                this.Name = name;
                this.Markup = markup;
            }
        }
    }
}
