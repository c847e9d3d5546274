// Stand-in for mshtml.HTMLDocumentClass: a detached document that keeps the markup written to it.
// write/close put the text inside <HTML>/<BODY> into body.innerHTML; there is no parser, so
// body.all is empty and no selection exists; body.createTextRange gives a TextRange.
using System.Collections;
using System.Text;
using System.Text.RegularExpressions;

namespace mshtml
{
    public class HTMLDocumentClass : HTMLDocument
    {
        private readonly StringBuilder _written = new StringBuilder();
        private readonly DetachedBody _body = new DetachedBody();

        public IHTMLElement body { get { return _body; } }
        /// <summary>
        /// Always null here, while an mshtml document always gives a selection object, whose type
        /// is "None" when nothing is selected.
        /// </summary>
        public IHTMLSelectionObject selection { get { return null; } }
        public IHTMLStyleSheetsCollection styleSheets { get { return null; } }
        public string designMode { get; set; } = "Off";

        public void write(params object[] psarray)
        {
            foreach (object o in psarray) _written.Append(o);
        }

        public void close()
        {
            string html = Regex.Replace(_written.ToString(), @"</?(html|body)\b[^>]*>", "", RegexOptions.IgnoreCase);
            _body.innerHTML = html;
            _written.Length = 0;
        }

        public void clear()
        {
            _written.Length = 0;
            _body.innerHTML = "";
        }

        public IHTMLStyleSheet createStyleSheet(string bstrHref = "", int lIndex = -1) { return null; }

        private class DetachedBody : HTMLBody
        {
            public IHTMLStyle style { get { return null; } }
            /// <summary>
            /// Always empty here; in mshtml, all lists every element inside the body.
            /// </summary>
            public object all { get { return new EmptyCollection(); } }
            public string innerHTML { get; set; } = "";
            public string innerText
            {
                get { return Regex.Replace(innerHTML, "<[^>]*>", ""); }
                set { innerHTML = value; }
            }
            public string tagName { get { return "BODY"; } }
            public string outerHTML { get { return "<BODY>" + innerHTML + "</BODY>"; } set { } }
            public IHTMLElement parentElement { get { return null; } }
            public object getAttribute(string strAttributeName, int lFlags = 0) { return null; }
            public void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1) { }
            public bool removeAttribute(string strAttributeName, int lFlags = 1) { return false; }
            public IHTMLTxtRange createTextRange() { return new TextRange(this, 0, innerHTML.Length); }
        }

        private class EmptyCollection : IHTMLElementCollection
        {
            public int length { get { return 0; } set { } }
            public object item(object name = null, object index = null) { return null; }
            public IEnumerator GetEnumerator() { return new object[0].GetEnumerator(); }
        }
    }
}
