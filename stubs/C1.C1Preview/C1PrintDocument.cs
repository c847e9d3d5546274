// Stand-in for ComponentOne C1Preview: the document. Body holds the render objects;
// Generate lays them out into pages (measured with GDI+), Print sends the pages to a
// printer through System.Drawing.Printing, and the preview control and exporters read them.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;

namespace C1.C1Preview
{
    public class LongOperationEventArgs : EventArgs
    {
        public LongOperationEventArgs(double complete) { Complete = complete; }
        /// <summary>Fraction done, 0 to 1.</summary>
        public double Complete { get; private set; }
    }

    public delegate void LongOperationEventHandler(object sender, LongOperationEventArgs e);

    public class C1PrintDocument
    {
        private List<Page> _pages;

        public static bool UsePrinterForDefaultPageSettings { get; set; }
        public static MeasurementDeviceEnum MeasurementDevice { get; set; }

        public event LongOperationEventHandler LongOperation;

        public RenderArea Body { get; } = new RenderArea();
        public Style Style { get; } = new Style();
        public bool Cancel { get; set; }
        public int PageCount { get { return Pages.Count; } }

        internal List<Page> Pages
        {
            get
            {
                if (_pages == null) Generate();
                return _pages;
            }
        }

        public void Generate()
        {
            _pages = Layout.Paginate(this, GdiMeasurer.Instance, OnLongOperation);
            OnLongOperation(1);
        }

        internal void OnLongOperation(double complete)
        {
            var h = LongOperation;
            if (h != null) h(this, new LongOperationEventArgs(complete));
        }

        /// <summary>Prints the pages in the settings' range on the settings' printer.</summary>
        public void Print(PrinterSettings printerSettings, bool showProgress)
        {
            var pages = Pages;
            int first = 0, last = pages.Count - 1;
            if (printerSettings.PrintRange == PrintRange.SomePages)
            {
                first = Math.Max(0, printerSettings.FromPage - 1);
                last = Math.Min(last, printerSettings.ToPage - 1);
            }
            if (first > last) return;
            using (var pd = new PrintDocument())
            {
                pd.PrinterSettings = printerSettings;
                if (!showProgress) pd.PrintController = new StandardPrintController();
                int index = first;
                pd.QueryPageSettings += (s, e) => e.PageSettings.Landscape = pages[index].Landscape;
                pd.PrintPage += (s, e) =>
                {
                    var g = e.Graphics;
                    g.PageUnit = GraphicsUnit.Point;
                    g.TranslateTransform(-e.PageSettings.HardMarginX * 72 / 100f, -e.PageSettings.HardMarginY * 72 / 100f);
                    GdiRenderer.Draw(g, pages[index]);
                    index++;
                    e.HasMorePages = index <= last;
                };
                pd.Print();
            }
        }
    }

    internal sealed class GdiMeasurer : IMeasurer
    {
        internal static readonly GdiMeasurer Instance = new GdiMeasurer();
        private readonly Graphics _g;
        private readonly StringFormat _format;

        private GdiMeasurer()
        {
            // Text is always measured on a 1x1 bitmap's graphics here, whatever MeasurementDevice
            // is set to; C1Preview measures on the device that setting names (screen or printer).
            _g = Graphics.FromImage(new Bitmap(1, 1));
            _g.PageUnit = GraphicsUnit.Pixel;
            _format = (StringFormat)StringFormat.GenericTypographic.Clone();
            _format.FormatFlags |= StringFormatFlags.MeasureTrailingSpaces;
        }

        public double Width(string text, FontSpec font)
        {
            if (string.IsNullOrEmpty(text)) return 0;
            lock (_g) return _g.MeasureString(text, GdiRenderer.Font(font), PointF.Empty, _format).Width;
        }

        public double LineHeight(FontSpec font)
        {
            return GdiRenderer.Font(font).GetHeight();
        }
    }

    internal static class GdiRenderer
    {
        private static readonly Dictionary<string, Font> Fonts = new Dictionary<string, Font>();

        internal static Font Font(FontSpec f)
        {
            lock (Fonts)
            {
                Font font;
                if (!Fonts.TryGetValue(f.Key, out font))
                    Fonts[f.Key] = font = new Font(f.Name, f.Size > 0 ? f.Size : 10f, f.GdiStyle, GraphicsUnit.Pixel);
                return font;
            }
        }

        /// <summary>
        /// Draws a page on a graphics whose world unit is the point (point page unit, or pixels
        /// scaled); fonts are made in pixels of the point size so they take the world unit too.
        /// </summary>
        internal static void Draw(Graphics g, Page page)
        {
            foreach (var i in page.Items)
            {
                switch (i.Kind)
                {
                    case ItemKind.Fill:
                        using (var b = new SolidBrush(i.Color)) g.FillRectangle(b, (float)i.X, (float)i.Y, (float)i.W, (float)i.H);
                        break;
                    case ItemKind.Line:
                        using (var p = new Pen(i.Color, (float)i.LineWidth))
                            g.DrawLine(p, (float)i.X, (float)i.Y, (float)(i.X + i.W), (float)(i.Y + i.H));
                        break;
                    case ItemKind.Text:
                        using (var b = new SolidBrush(i.Color))
                            g.DrawString(i.Text, Font(i.Font), b, (float)i.X, (float)i.Y, StringFormat.GenericTypographic);
                        break;
                    case ItemKind.Image:
                        g.DrawImage(i.Image, (float)i.X, (float)i.Y, (float)i.W, (float)i.H);
                        break;
                }
            }
        }
    }
}
