// Stand-in for the mshtml interop interfaces (Microsoft.mshtml): only the members the program calls.
// Under Mono the WebBrowser has no engine, so no live document ever hands these out; they let the
// editor's code compile and are implemented by the detached HTMLDocumentClass below.
using System.Collections;
using System.Runtime.InteropServices;

namespace mshtml
{
    public interface IHTMLEventObj
    {
        bool altKey { get; }
        bool ctrlKey { get; }
        int keyCode { get; set; }
    }

    public interface IHTMLElementCollection : IEnumerable
    {
        int length { get; set; }
        object item(object name = null, object index = null);
    }

    public interface IHTMLStyle
    {
        string fontFamily { get; set; }
        string fontStyle { get; set; }
        string fontWeight { get; set; }
        object fontSize { get; set; }
        string textAlign { get; set; }
        object lineHeight { get; set; }
        string margin { get; set; }
        object zoom { get; set; }
        bool removeAttribute(string strAttributeName, int lFlags = 1);
    }

    public interface IHTMLElement
    {
        IHTMLStyle style { get; }
        object all { get; }
        string innerHTML { get; set; }
        string innerText { get; set; }
        string tagName { get; }
        string outerHTML { get; set; }
        IHTMLElement parentElement { get; }
        object getAttribute(string strAttributeName, int lFlags = 0);
        void setAttribute(string strAttributeName, object AttributeValue, int lFlags = 1);
        bool removeAttribute(string strAttributeName, int lFlags = 1);
    }

    public interface IHTMLTxtRange
    {
        string text { get; set; }
        string htmlText { get; }
        void collapse(bool Start = true);
        void pasteHTML(string html);
        int move(string Unit, int Count = 1);
        bool findText(string String, int count = 1073741823, int Flags = 0);
        void select();
        void scrollIntoView(bool fStart = true);
        IHTMLElement parentElement();
    }

    public interface HTMLBody : IHTMLElement
    {
        IHTMLTxtRange createTextRange();
    }

    public interface IHTMLSelectionObject
    {
        object createRange();
        string type { get; }
    }

    public interface IHTMLStyleSheet
    {
        string cssText { get; set; }
    }

    public interface IHTMLStyleSheetsCollection : IEnumerable
    {
        int length { get; }
        object item(object pvarIndex);
    }

    public interface IHTMLDocument2
    {
        IHTMLElement body { get; }
        IHTMLSelectionObject selection { get; }
        IHTMLStyleSheetsCollection styleSheets { get; }
        string designMode { get; set; }
        void write(params object[] psarray);
        void close();
        void clear();
        IHTMLStyleSheet createStyleSheet(string bstrHref = "", int lIndex = -1);
    }

    public interface HTMLDocument : IHTMLDocument2
    {
    }

    public interface IHTMLTableCell
    {
        int cellIndex { get; }
    }

    public interface IHTMLTableRow
    {
        int rowIndex { get; }
        IHTMLElementCollection cells { get; }
        object insertCell(int index = -1);
        void deleteCell(int index = -1);
    }

    public interface IHTMLTable
    {
        IHTMLElementCollection rows { get; }
        string align { get; set; }
        object border { get; set; }
        object cellPadding { get; set; }
        object cellSpacing { get; set; }
        object width { get; set; }
        object insertRow(int index = -1);
        void deleteRow(int index = -1);
    }

    /// <summary>
    /// Has the interop GUID but lacks the IDispatch interface type and the per-event DispId
    /// attributes that the interop assembly's event interface carries.
    /// </summary>
    [Guid("3050F613-98B5-11CF-BB82-00AA00BDCE0B")]
    public interface HTMLDocumentEvents2
    {
        bool onhelp(IHTMLEventObj pEvtObj);
        bool onclick(IHTMLEventObj pEvtObj);
        bool ondblclick(IHTMLEventObj pEvtObj);
        void onkeydown(IHTMLEventObj pEvtObj);
        void onkeyup(IHTMLEventObj pEvtObj);
        bool onkeypress(IHTMLEventObj pEvtObj);
        void onmousedown(IHTMLEventObj pEvtObj);
        void onmousemove(IHTMLEventObj pEvtObj);
        void onmouseup(IHTMLEventObj pEvtObj);
        void onmouseout(IHTMLEventObj pEvtObj);
        void onmouseover(IHTMLEventObj pEvtObj);
        void onreadystatechange(IHTMLEventObj pEvtObj);
        bool onbeforeupdate(IHTMLEventObj pEvtObj);
        void onafterupdate(IHTMLEventObj pEvtObj);
        bool onrowexit(IHTMLEventObj pEvtObj);
        void onrowenter(IHTMLEventObj pEvtObj);
        bool ondragstart(IHTMLEventObj pEvtObj);
        bool onselectstart(IHTMLEventObj pEvtObj);
        bool onerrorupdate(IHTMLEventObj pEvtObj);
        bool oncontextmenu(IHTMLEventObj pEvtObj);
        bool onstop(IHTMLEventObj pEvtObj);
        void onrowsdelete(IHTMLEventObj pEvtObj);
        void onrowsinserted(IHTMLEventObj pEvtObj);
        void oncellchange(IHTMLEventObj pEvtObj);
        void onpropertychange(IHTMLEventObj pEvtObj);
        void ondatasetchanged(IHTMLEventObj pEvtObj);
        void ondataavailable(IHTMLEventObj pEvtObj);
        void ondatasetcomplete(IHTMLEventObj pEvtObj);
        void onbeforeeditfocus(IHTMLEventObj pEvtObj);
        void onselectionchange(IHTMLEventObj pEvtObj);
        bool oncontrolselect(IHTMLEventObj pEvtObj);
        bool onmousewheel(IHTMLEventObj pEvtObj);
        void onfocusin(IHTMLEventObj pEvtObj);
        void onfocusout(IHTMLEventObj pEvtObj);
        void onactivate(IHTMLEventObj pEvtObj);
        void ondeactivate(IHTMLEventObj pEvtObj);
        bool onbeforeactivate(IHTMLEventObj pEvtObj);
        bool onbeforedeactivate(IHTMLEventObj pEvtObj);
    }
}
