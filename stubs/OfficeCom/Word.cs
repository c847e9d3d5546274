// Stand-in for Word.Application (no COM here): opens a saved document - .docx (through
// DocumentFormat.OpenXml) or RTF content under any name, as the Aspose.Words stand-in writes .doc -
// and offers what 061's WordPostProcessor calls late-bound: Documents.Open, Fields (Type, Update),
// Sections(i).Range.Fields, Bookmarks(i).Name/.Range.Tables.Item(n).AutoFormat(Format), Save, Close,
// Quit. Updating a TOC field writes one line per Heading 1-9 paragraph in the levels its \o switch
// names, indented by a tab a level; there is no page layout here, so the entries carry no page numbers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;

namespace OfficeCom
{
    /// <summary>A 1-based collection as Office hands out: Count, Item(n) and For Each.</summary>
    public class OfficeCollection<T> : IEnumerable
    {
        internal readonly List<T> Items;
        internal OfficeCollection(IEnumerable<T> items) { Items = items.ToList(); }
        public int Count { get { return Items.Count; } }
        public T Item(int Index) { return Items[Index - 1]; }
        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    [ComVisible(true), ProgId("Word.Application")]
    public class WordApplication
    {
        public WordApplication() { Documents = new WordDocuments(); }
        public WordDocuments Documents { get; private set; }
        public string Version { get { return "16.0"; } }
        public bool Visible { get; set; }
        public void Quit() { Documents.Open_.Clear(); }
    }

    public class WordDocuments : IEnumerable
    {
        internal readonly List<WordDocument> Open_ = new List<WordDocument>();
        public int Count { get { return Open_.Count; } }
        public WordDocument Open(string FileName)
        {
            var doc = new WordDocument(this, FileName);
            Open_.Add(doc);
            return doc;
        }
        public IEnumerator GetEnumerator() { return Open_.GetEnumerator(); }
    }

    public class WordDocument
    {
        private readonly WordDocuments _owner;
        internal readonly IWordFile File;

        internal WordDocument(WordDocuments owner, string fileName)
        {
            _owner = owner;
            FullName = fileName;
            byte[] head = new byte[5];
            using (var fs = System.IO.File.OpenRead(fileName)) fs.Read(head, 0, 5);
            File = Encoding.ASCII.GetString(head) == @"{\rtf" ? (IWordFile)new RtfFile(fileName) : new DocxFile(fileName);
        }

        public string FullName { get; private set; }

        public OfficeCollection<WordField> Fields
        {
            get { return new OfficeCollection<WordField>(File.Fields().Select(f => new WordField(this, f))); }
        }

        public OfficeCollection<WordSection> Sections
        {
            get { return new OfficeCollection<WordSection>(Enumerable.Range(0, File.SectionCount).Select(i => new WordSection(this, i))); }
        }

        public OfficeCollection<WordBookmark> Bookmarks
        {
            get { return new OfficeCollection<WordBookmark>(File.Bookmarks().Select(b => new WordBookmark(this, b.Key, b.Value))); }
        }

        public void Save() { File.Save(); }
        public void Close() { _owner.Open_.Remove(this); }
    }

    public class WordSection
    {
        internal WordSection(WordDocument doc, int index) { Range = new WordRange(doc, doc.File.Fields().Where(f => f.Section == index), new object[0]); }
        public WordRange Range { get; private set; }
    }

    public class WordRange
    {
        internal WordRange(WordDocument doc, IEnumerable<FieldInfo> fields, IEnumerable<object> tables)
        {
            Fields = new OfficeCollection<WordField>(fields.Select(f => new WordField(doc, f)));
            Tables = new OfficeCollection<WordTable>(tables.Select(t => new WordTable(doc, t)));
        }
        public OfficeCollection<WordField> Fields { get; private set; }
        public OfficeCollection<WordTable> Tables { get; private set; }
    }

    public class WordBookmark
    {
        internal WordBookmark(WordDocument doc, string name, List<object> tables)
        {
            Name = name;
            Range = new WordRange(doc, new FieldInfo[0], tables);
        }
        public string Name { get; private set; }
        public WordRange Range { get; private set; }
    }

    public class WordField
    {
        private readonly WordDocument _doc;
        private readonly FieldInfo _field;
        internal WordField(WordDocument doc, FieldInfo field) { _doc = doc; _field = field; }

        public string Code { get { return _field.Code; } }

        /// <summary>The WdFieldType of the field's keyword: TOC 13, PAGE 33, DATE 31, TIME 32, INCLUDEPICTURE 67; others -1.</summary>
        public int Type
        {
            get
            {
                string word = _field.Code.Trim().Split(' ')[0].ToUpperInvariant();
                switch (word)
                {
                    case "TOC": return 13;
                    case "DATE": return 31;
                    case "TIME": return 32;
                    case "PAGE": return 33;
                    case "INCLUDEPICTURE": return 67;
                    default: return -1;
                }
            }
        }

        /// <summary>Recomputes a TOC field from the document's headings; other fields keep their result.</summary>
        public bool Update()
        {
            if (Type != 13) return true;
            int from = 1, to = 9;
            Match m = Regex.Match(_field.Code, @"\\o\s*""(\d)-(\d)""");
            if (m.Success) { from = int.Parse(m.Groups[1].Value); to = int.Parse(m.Groups[2].Value); }
            _doc.File.SetFieldResult(_field, _doc.File.Headings().Where(h => h.Key >= from && h.Key <= to).ToList());
            return true;
        }
    }

    public class WordTable
    {
        private readonly WordDocument _doc;
        private readonly object _table;
        internal WordTable(WordDocument doc, object table) { _doc = doc; _table = table; }

        /// <summary>Applies a WdTableFormat look: 0 none (no borders), 1 Simple 1, 4 Classic 1, 9 Colorful 2,
        /// 15 Columns 5, 29 List 6; any other keeps plain borders.</summary>
        public void AutoFormat(int Format = 0)
        {
            TableLook look;
            switch (Format)
            {
                case 0: look = new TableLook(false, null, null, false); break;
                case 4: look = new TableLook(true, "C0C0C0", null, false); break;
                case 9: look = new TableLook(true, "800000", null, false); break;
                case 15: look = new TableLook(true, "000080", null, true); break;
                case 29: look = new TableLook(true, "008080", "E0E0E0", false); break;
                default: look = new TableLook(true, null, null, false); break;
            }
            _doc.File.AutoFormat(_table, look);
        }
    }

    /// <summary>Borders on or off, a header-row fill, a fill for every other body row, or a fill for every other column.</summary>
    internal class TableLook
    {
        public TableLook(bool borders, string header, string band, bool columns) { Borders = borders; HeaderFill = header; BandFill = band; ColumnBands = columns; }
        public bool Borders, ColumnBands;
        public string HeaderFill, BandFill;

        public string FillFor(int row, int col)
        {
            if (row == 0 && HeaderFill != null) return HeaderFill;
            if (ColumnBands && col % 2 == 1) return "C0C0FF";
            if (BandFill != null && row % 2 == 0) return BandFill;
            return null;
        }
    }

    internal class FieldInfo
    {
        public int Section;
        public string Code;
        public object Key;
    }

    /// <summary>One saved document's format: its sections, fields, headings (level, text), bookmarks with the tables inside them.</summary>
    internal interface IWordFile
    {
        int SectionCount { get; }
        List<FieldInfo> Fields();
        List<KeyValuePair<int, string>> Headings();
        Dictionary<string, List<object>> Bookmarks();
        void SetFieldResult(FieldInfo field, List<KeyValuePair<int, string>> entries);
        void AutoFormat(object table, TableLook look);
        void Save();
    }
}
