/*
 * Tests an HTML view control and an IE-based content view. One test checks that the view's height
 * follows its wrapped content and that each change is announced. Another checks that a click on a
 * link reaches the Action handler. A third checks that image blobs are written out as files that
 * the processed HTML points at. A small subclass exposes the protected click handler so that a
 * click can be simulated without a window.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Renvetro.Events;
using Renvetro.HtmlContent;
using Xunit;

namespace Renvetro.Tests
{
    public class HtmlViewTests
    {
        private class ClickableHtmlView : HtmlView
        {
            /// <summary>
            /// Builds a single left click at p and passes it straight to OnMouseClick.
            /// </summary>
            public void ClickAt(Point p) { OnMouseClick(new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)); }
        }

        // Wizard text: the view's height follows its wrapped content and is announced.
        [Fact]
        public void HeightFollowsWrappedContent()
        {
            using (HtmlView view = new HtmlView { Width = 400 })
            {
                int changes = 0;
                view.HeightChanged += (s, e) => changes++;
                view.Html = "<p>Alpha <b>beta</b> gamma delta</p>";
                int oneLine = view.Height;
                Assert.True(oneLine > 0);
                // Setting Html once must raise HeightChanged exactly once.
                Assert.Equal(1, changes);
                // At 40 pixels the words must wrap onto more lines, so the height has to grow.
                view.Width = 40;
                Assert.True(view.Height > oneLine);
                view.Html = "";
                Assert.Equal(0, view.Height);
            }
        }

        [Fact]
        public void LinkClickGoesToAction()
        {
            using (ClickableHtmlView view = new ClickableHtmlView { Width = 300 })
            {
                Uri clicked = null;
                view.Action = new DelegateEventHandler<ActionEventArgs>((s, e) => { clicked = e.Url; e.Cancel = true; });
                view.Html = "<a href=\"action:next\">Next</a> step";
                // Point (2, 2) is at the top left, inside the link text "Next", so the click lands
                // on the link.
                view.ClickAt(new Point(2, 2));
                Assert.Equal("action:next", clicked.OriginalString);
            }
        }

        // Examples: images kept as blobs are written out and the HTML points at them.
        [Fact]
        public void ProcessedHtmlPointsImagesAtTheirBlobs()
        {
            HtmlContent.HtmlContent content = new HtmlContent.HtmlContent("<p><img src=\"logo.png\"></p>");
            content.Blobs["logo.png"] = new byte[] { 1, 2, 3 };
            using (HtmlContentViewIE view = new HtmlContentViewIE())
            {
                view.HtmlContent = content;
                // Takes the first src attribute that holds a file: URL; the file at its local path
                // must contain the blob's bytes.
                Match src = Regex.Match(view.ProcessedHtml, "src=\"(file:[^\"]+)\"");
                Assert.True(src.Success, view.ProcessedHtml);
                Assert.Equal(new byte[] { 1, 2, 3 }, File.ReadAllBytes(new Uri(src.Groups[1].Value).LocalPath));
            }
        }
    }
}
