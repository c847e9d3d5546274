using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Text;
using DravoTec.WinForms;
using DravoTec.WinForms.DataProviders;
using DravoTec.WinForms.Internal;
using Xunit;

namespace Renvetro.Tests
{
    public class ChartJobTests
    {
        const string Table = "\tSales\tCosts\nJan\t10\t5\nFeb\t20\t\nMar\t30\t12\n";

        static Chart ChartFromText()
        {
            Chart chart = new Chart { Size = new Size(400, 300) };
            chart.DataSource = new TextProvider(new StringReader(Table));
            return chart;
        }

        // Text data provider: columns become series, rows points, the first column labels;
        // an empty cell is a hidden point.
        [Fact]
        public void TextProviderFillsSeriesPointsAndLabels()
        {
            using (Chart chart = ChartFromText())
            {
                Assert.Equal(2, chart.Data.Series);
                Assert.Equal(3, chart.Data.Points);
                Assert.Equal(30d, chart.Data.Y[0, 2]);
                Assert.True(chart.Data.IsHidden(1, 1));
                Assert.Equal("Costs", chart.Series[1].Text);
                Assert.Equal("Feb", chart.AxisX.Labels[1]);
            }
            // An escaped quote after a plain 't' lands in its own place.
            using (Chart chart = new Chart { Size = new Size(400, 300) })
            {
                chart.DataSource = new TextProvider(new StringReader("\tSales\nBat\\\"s\t10\n"));
                Assert.Equal("Bat\"s", chart.AxisX.Labels[0]);
            }
        }

        // Export to text: the written table reads back through the text provider unchanged.
        [Fact]
        public void TextExportReadsBack()
        {
            using (Chart chart = ChartFromText())
            using (Chart copy = new Chart())
            {
                MemoryStream ms = new MemoryStream();
                chart.Export(FileFormat.Text, ms);
                string text = Encoding.UTF8.GetString(ms.ToArray());
                Assert.StartsWith("\tSales\tCosts", text);
                copy.Import(FileFormat.Text, new MemoryStream(ms.ToArray()));
                Assert.Equal(chart.Data.Points, copy.Data.Points);
                Assert.Equal(12d, copy.Data.Y[1, 2]);
                Assert.True(copy.Data.IsHidden(1, 1));
            }
        }

        // Export to bitmap and hit test: each bar is drawn in its series' colour (a colour
        // set on a series wins over the palette) and a hit test on it names its series and point;
        // the margin outside the plot is no object.
        [Fact]
        public void BitmapExportDrawsBarsThatHitTestFinds()
        {
            using (Chart chart = ChartFromText())
            {
                Color red = Color.FromArgb(255, 200, 0, 0);
                chart.AllSeries.Gallery = Gallery.Bar;
                chart.Series[0].Color = red;
                MemoryStream ms = new MemoryStream();
                chart.Export(FileFormat.Bitmap, ms);
                Assert.Equal(HitType.None, chart.HitTest(2, 150).HitType);
                Color[] seen = new Color[2];
                using (Bitmap bmp = new Bitmap(ms))
                    for (int x = 40; x < 400; x++)
                    {
                        HitTestEventArgs hit = chart.HitTest(x, 240);
                        if (hit.HitType == HitType.Points && hit.Point == 0)
                            seen[hit.Series] = bmp.GetPixel(x, 240);
                    }
                Assert.Equal(red.ToArgb(), seen[0].ToArgb());
                Assert.False(seen[1].IsEmpty);
                Assert.NotEqual(red.ToArgb(), seen[1].ToArgb());
                Assert.NotEqual(chart.BackColor.ToArgb(), seen[1].ToArgb());
            }
        }

        // An exclusive gallery type added to the chart (one that records its activations) is
        // deactivated with its own index when the chart switches to a built-in gallery.
        class ExclusiveGallery : IGalleryType, IGalleryTypeEx
        {
            public string Calls = "";
            public void Reset() { }
            public int GetNumSeries(int gallery) { return 1; }
            public GalleryProp GetProperties(int gallery) { return GalleryProp.Axis; }
            public object GetAttr(int gallery, GalleryAttribute attribute, object param, PaintMarkBase pm) { return null; }
            public void Paint(int gallery, PaintMarkBase pm, out int prev, out int next) { prev = next = 0; }
            public bool CanActivate(int gallery, int series) { return true; }
            public void Activate(int galleryIndex, bool activate, int p2, Chart chart) { Calls += galleryIndex + (activate ? "+" : "-"); }
        }

        [Fact]
        public void ExclusiveGalleryIsDeactivatedWithItsOwnIndex()
        {
            using (Chart chart = ChartFromText())
            {
                ExclusiveGallery own = new ExclusiveGallery();
                // Activated as the chart activates an added gallery type (number 100, index 0).
                typeof(GlobalAttributes).GetMethod("ActivateGallery", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(chart.AllSeries, new object[] { (Gallery)100, 0, own, own, false });
                chart.AllSeries.Gallery = Gallery.Area;
                Assert.Equal("0+0-", own.Calls);
            }
        }

        // The gallery state that the chart's attributes hold for its engines (read through the
        // ambient) takes an added gallery type's own index, not its gallery number.
        [Fact]
        public void AddedGalleryStateKeepsItsOwnIndex()
        {
            using (Chart chart = ChartFromText())
            {
                ExclusiveGallery own = new ExclusiveGallery();
                typeof(GlobalAttributes).GetMethod("ActivateGallery", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(chart.AllSeries, new object[] { (Gallery)100, 0, own, own, false });
                Assert.Equal(0, ((IAmbient)chart).GlobalAttributes.galleryIndex);
            }
        }

        // Sample data for a bound list: with the x-values style set, a date field gives the
        // x-values; without it the date field is left out.
        class Sale
        {
            public DateTime Day { get; set; }
            public double Amount { get; set; }
        }

        [Fact]
        public void SampleDataTakesDateFieldAsXValuesWhenAsked()
        {
            using (Chart chart = ChartFromText())
            {
                Type type = typeof(Chart).Assembly.GetType("DravoTec.WinForms.DataProviders.RandomDataProvider");
                Func<FieldMapCollection> map = () => ((IDataProviderEx)Activator.CreateInstance(type,
                    new object[] { chart, 1, 3, System.ComponentModel.TypeDescriptor.GetProperties(typeof(Sale)) })).TransformFieldMap(null);
                chart.RandomData.Style = RandomDataStyles.XValues;
                FieldMapCollection fields = map();
                Assert.Equal(2, fields.Count);
                Assert.Equal(FieldUsage.XValue, fields[0].Usage);
                Assert.Equal("Day", fields[0].Name);
                chart.RandomData.Style = RandomDataStyles.Labels;
                fields = map();
                Assert.Equal(1, fields.Count);
                Assert.Equal(FieldUsage.Value, fields[0].Usage);
            }
        }

        // Importing an empty text file gives an empty chart; a text whose first line is empty
        // reads its data rows.
        [Fact]
        public void EmptyTextImportsAsNoData()
        {
            using (Chart chart = ChartFromText())
            {
                chart.Import(FileFormat.Text, new MemoryStream());
                Assert.Equal(0, chart.Data.Points);
                chart.Import(FileFormat.Text, new MemoryStream(Encoding.UTF8.GetBytes("\n10\n20\n")));
                Assert.Equal(20d, chart.Data.Y[0, 2]);
            }
        }

        // Export to metafile, as the dashboard, Cash Pilot and printing ask for it (Wmf): where
        // no metafile encoder is had (Mono) the chart still comes out as a picture of its size.
        [Fact]
        public void MetafileExportGivesAPicture()
        {
            using (Chart chart = ChartFromText())
            {
                MemoryStream ms = new MemoryStream();
                chart.Export(FileFormat.Metafile, ms);
                ms.Position = 0;
                using (Image picture = Image.FromStream(ms))
                    Assert.Equal(new Size(400, 300), picture.Size);
            }
        }
    }
}
