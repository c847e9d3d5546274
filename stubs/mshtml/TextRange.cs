// Stand-in for the mshtml interop type IHTMLTxtRange: a range of the text of an HTMLBody, held
// as start and end offsets into the body's HTML source. findText looks in the text only (tags
// skipped, entities read as their character) from the range's start onward; flag 2 matches whole
// words and flag 4 matches case. Setting text replaces the range's source with the text, HTML
// encoded. move only knows the "word" and "character" units. select and scrollIntoView do
// nothing. A body's createTextRange gives one over its whole text.
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;

namespace mshtml
{
    /// <summary>The text of an HTML source, each character mapped back to its source span.</summary>
    internal class TextProjection
    {
        public string Text;
        public List<int> Starts = new List<int>();
        public List<int> Ends = new List<int>();

        public static TextProjection Of(string html)
        {
            var projection = new TextProjection();
            var text = new StringBuilder();
            int i = 0;
            while (i < html.Length)
            {
                char c = html[i];
                if (c == '<')
                {
                    int close = html.IndexOf('>', i);
                    i = close < 0 ? html.Length : close + 1;
                    continue;
                }
                int end = i + 1;
                string character = c.ToString();
                if (c == '&')
                {
                    int semicolon = html.IndexOf(';', i);
                    if (semicolon > i && semicolon - i <= 10)
                    {
                        string decoded = WebUtility.HtmlDecode(html.Substring(i, semicolon - i + 1));
                        if (decoded.Length == 1)
                        {
                            character = decoded;
                            end = semicolon + 1;
                        }
                    }
                }
                text.Append(character);
                projection.Starts.Add(i);
                projection.Ends.Add(end);
                i = end;
            }
            projection.Text = text.ToString();
            return projection;
        }

        /// <summary>The index of the first character whose source starts at or after offset.</summary>
        public int IndexAt(int offset)
        {
            int index = 0;
            while (index < Starts.Count && Starts[index] < offset) index++;
            return index;
        }
    }

    public class TextRange : IHTMLTxtRange
    {
        private readonly IHTMLElement _body;
        private int _start;
        private int _end;

        internal TextRange(IHTMLElement body, int start, int end)
        {
            _body = body;
            _start = start;
            _end = end;
        }

        public string text
        {
            get
            {
                return TextProjection.Of(_body.innerHTML.Substring(_start, _end - _start)).Text;
            }
            set
            {
                string encoded = WebUtility.HtmlEncode(value ?? "");
                string html = _body.innerHTML;
                _body.innerHTML = html.Substring(0, _start) + encoded + html.Substring(_end);
                _end = _start + encoded.Length;
            }
        }

        public string htmlText
        {
            get { return _body.innerHTML.Substring(_start, _end - _start); }
        }

        public bool findText(string String, int count = 1073741823, int Flags = 0)
        {
            if (string.IsNullOrEmpty(String)) return false;
            TextProjection projection = TextProjection.Of(_body.innerHTML);
            StringComparison comparison = (Flags & 4) != 0 ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
            int from = projection.IndexAt(_start);
            while (from <= projection.Text.Length - String.Length)
            {
                int found = projection.Text.IndexOf(String, from, comparison);
                if (found < 0) return false;
                int after = found + String.Length;
                bool wholeWord = (found == 0 || !IsWordChar(projection.Text[found - 1]))
                    && (after == projection.Text.Length || !IsWordChar(projection.Text[after]));
                if ((Flags & 2) == 0 || wholeWord)
                {
                    _start = projection.Starts[found];
                    _end = projection.Ends[after - 1];
                    return true;
                }
                from = found + 1;
            }
            return false;
        }

        /// <summary>
        /// Collapses to the start and moves by Count units forward; returns how many it moved,
        /// 0 at the end of the text.
        /// </summary>
        public int move(string Unit, int Count = 1)
        {
            TextProjection projection = TextProjection.Of(_body.innerHTML);
            int index = projection.IndexAt(_start);
            int moved = 0;
            while (moved < Count && index < projection.Text.Length)
            {
                if (string.Equals(Unit, "word", StringComparison.OrdinalIgnoreCase))
                {
                    while (index < projection.Text.Length && IsWordChar(projection.Text[index])) index++;
                    while (index < projection.Text.Length && !IsWordChar(projection.Text[index])) index++;
                }
                else
                {
                    index++;
                }
                moved++;
            }
            _start = index < projection.Starts.Count ? projection.Starts[index] : _body.innerHTML.Length;
            _end = _start;
            return index < projection.Text.Length ? moved : 0;
        }

        public void collapse(bool Start = true)
        {
            if (Start) _end = _start; else _start = _end;
        }

        public void pasteHTML(string html)
        {
            string source = _body.innerHTML;
            _body.innerHTML = source.Substring(0, _start) + (html ?? "") + source.Substring(_end);
            _start += (html ?? "").Length;
            _end = _start;
        }

        public IHTMLElement parentElement() { return _body; }

        public void select() { }

        public void scrollIntoView(bool fStart = true) { }

        private static bool IsWordChar(char c)
        {
            return char.IsLetterOrDigit(c) || c == '_';
        }
    }
}
