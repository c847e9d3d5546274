// Stand-in for PowerPoint.Application (no COM here): the presentation object model that 063's
// PptExportProvider drives late-bound - Presentations.Add, Slides.Add(Index, Layout),
// Slides.InsertFromFile (an HTML file becomes a title-and-text slide holding its text),
// Shapes(n)/Shapes.Title/AddPicture, TextFrame.TextRange (Text, Font, Paragraphs.ParagraphFormat),
// shape position and size, Delete - and SaveAs, which writes the slides as a .pptx package
// (DocumentFormat.OpenXml) under the name given: PowerPoint opens that content also under .ppt.
// Sizes are in points on a 720 x 540 slide. Layouts: 1 title, 2 title and text, 11 title only, 12 blank.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace OfficeCom
{
    [ComVisible(true), ProgId("PowerPoint.Application")]
    public class PowerPointApplication
    {
        public PowerPointApplication() { Presentations = new Presentations(); }
        public Presentations Presentations { get; private set; }
        public string Version { get { return "16.0"; } }
        public int Visible { get; set; }
        public void Quit() { Presentations.Items.Clear(); }
    }

    public class Presentations : IEnumerable
    {
        internal readonly List<Presentation> Items = new List<Presentation>();
        public int Count { get { return Items.Count; } }
        public Presentation Add(int WithWindow = -1)
        {
            var p = new Presentation(this);
            Items.Add(p);
            return p;
        }
        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public class Presentation
    {
        private readonly Presentations _owner;
        internal Presentation(Presentations owner) { _owner = owner; Slides = new Slides(); }
        public Slides Slides { get; private set; }
        public string FullName { get; private set; }

        public void SaveAs(string FileName, int FileFormat = 0, int EmbedTrueTypeFonts = 0)
        {
            PptxWriter.Write(this, FileName);
            FullName = FileName;
        }

        public void Save() { if (FullName != null) PptxWriter.Write(this, FullName); }
        public void Close() { _owner.Items.Remove(this); }
    }

    public class Slides : IEnumerable
    {
        internal readonly List<Slide> Items = new List<Slide>();
        public int Count { get { return Items.Count; } }
        public Slide this[int Index] { get { return Items[Index - 1]; } }

        /// <summary>A new slide at Index (1-based; past the end appends) with the layout's placeholders.</summary>
        public Slide Add(int Index, int Layout)
        {
            var s = new Slide(this) { Layout = Layout };
            Items.Insert(Math.Max(0, Math.Min(Index - 1, Items.Count)), s);
            return s;
        }

        /// <summary>Reads an HTML file as PowerPoint reads an outline: one title-and-text slide after slide Index,
        /// its text the page's text (a line a paragraph, list item or table row). Returns the number of slides added.</summary>
        public int InsertFromFile(string FileName, int Index, int SlideStart = 1, int SlideEnd = -1)
        {
            string html = File.ReadAllText(FileName);
            html = Regex.Replace(html, @"<(script|style)[^>]*>.*?</\1\s*>|<!--.*?-->", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            html = Regex.Replace(html, @"\s+", " ");
            html = Regex.Replace(html, @"<br[^>]*>|</(p|div|li|tr|h[1-6])\s*>", "\n", RegexOptions.IgnoreCase);
            html = Regex.Replace(html, @"</t[dh]\s*>", "\t", RegexOptions.IgnoreCase);
            string text = WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", ""));
            var lines = text.Split('\n').Select(l => l.Trim()).Where(l => l.Length > 0);
            Slide s = Add(Index + 1, 2);
            s.Shapes[2].TextFrame.TextRange.Text = string.Join("\r", lines);
            return 1;
        }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public class Slide
    {
        private readonly Slides _owner;
        private int _layout;
        internal Slide(Slides owner) { _owner = owner; Shapes = new Shapes(); }
        public Shapes Shapes { get; private set; }
        public int SlideIndex { get { return _owner.Items.IndexOf(this) + 1; } }

        /// <summary>Setting the layout adds the placeholders it has and the slide lacks (title; body for layout 1 and 2).</summary>
        public int Layout
        {
            get { return _layout; }
            set
            {
                _layout = value;
                if (value != 12 && Shapes.Title == null)
                    Shapes.Items.Insert(0, new Shape(Shapes, Shape.Placeholder, 36, 18, 648, 90) { IsTitle = true, DefaultSize = value == 1 ? 44 : 36 });
                if ((value == 1 || value == 2) && Shapes.Items.Count(s => s.Type == Shape.Placeholder) < 2)
                    Shapes.Items.Insert(1, value == 1 ? new Shape(Shapes, Shape.Placeholder, 72, 252, 576, 120) { DefaultSize = 32 }
                                                      : new Shape(Shapes, Shape.Placeholder, 36, 126, 648, 378) { DefaultSize = 24 });
            }
        }

        public void Delete() { _owner.Items.Remove(this); }
    }

    public class Shapes : IEnumerable
    {
        internal readonly List<Shape> Items = new List<Shape>();
        public int Count { get { return Items.Count; } }
        public Shape this[int Index] { get { return Items[Index - 1]; } }
        public Shape Title { get { return Items.FirstOrDefault(s => s.IsTitle); } }

        /// <summary>A picture from a file, kept with the presentation; a width or height of -1 takes the image's own size.</summary>
        public Shape AddPicture(string FileName, int LinkToFile, int SaveWithDocument, float Left, float Top, float Width = -1, float Height = -1)
        {
            byte[] bytes = File.ReadAllBytes(FileName);
            using (var ms = new MemoryStream(bytes))
            using (Image img = Image.FromStream(ms))
            {
                if (Width < 0) Width = img.Width * 72f / (img.HorizontalResolution > 0 ? img.HorizontalResolution : 96);
                if (Height < 0) Height = img.Height * 72f / (img.VerticalResolution > 0 ? img.VerticalResolution : 96);
                var png = new MemoryStream();
                img.Save(png, System.Drawing.Imaging.ImageFormat.Png);
                var shape = new Shape(this, Shape.Picture, Left, Top, Width, Height) { Image = png.ToArray() };
                Items.Add(shape);
                return shape;
            }
        }

        public IEnumerator GetEnumerator() { return Items.GetEnumerator(); }
    }

    public class Shape
    {
        internal const int Picture = 13, Placeholder = 14;
        private readonly Shapes _owner;
        internal bool IsTitle;
        internal float DefaultSize = 18;
        internal byte[] Image;

        internal Shape(Shapes owner, int type, float left, float top, float width, float height)
        {
            _owner = owner; Type = type; Left = left; Top = top; Width = width; Height = height;
            TextFrame = new TextFrame(this);
        }

        /// <summary>The MsoShapeType: 13 picture, 14 placeholder.</summary>
        public int Type { get; private set; }
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public TextFrame TextFrame { get; private set; }
        public bool HasTextFrame { get { return Type == Placeholder; } }
        public void Delete() { _owner.Items.Remove(this); }
        /// <summary>Applies picked-up formatting; nothing has been picked up here, so it keeps the shape as it is.</summary>
        public void Apply() { }
    }

    public class TextFrame
    {
        internal TextFrame(Shape shape) { TextRange = new TextRange(shape); }
        public TextRange TextRange { get; private set; }
        /// <summary>MsoVerticalAnchor: 1 top, 3 middle, 4 bottom.</summary>
        public int VerticalAnchor { get; set; } = 1;
    }

    public class TextRange
    {
        internal TextRange(Shape shape)
        {
            Font = new TextFont { Size = shape.DefaultSize };
            ParagraphFormat = new ParagraphFormat();
        }
        public string Text { get; set; } = "";
        public TextFont Font { get; private set; }
        public ParagraphFormat ParagraphFormat { get; private set; }
        /// <summary>The paragraphs from Start for Length; here the whole range, so formatting set on it applies to all.</summary>
        public TextRange Paragraphs(int Start = -1, int Length = -1) { return this; }
    }

    public class TextFont
    {
        public float Size { get; set; }
        public string Name { get; set; } = "Arial";
        public int Bold { get; set; }
    }

    public class ParagraphFormat
    {
        /// <summary>PpParagraphAlignment: 1 left, 2 center, 3 right.</summary>
        public int Alignment { get; set; } = 1;
    }
}
