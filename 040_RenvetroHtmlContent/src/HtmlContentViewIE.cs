using System;
using System.ComponentModel;
using System.IO;
using System.Text.RegularExpressions;

namespace Renvetro.HtmlContent
{
    /// <summary>
    /// Shows an HtmlContent: its images come from the content's Blobs, written to a temporary folder,
    /// and its action links call the content's Actions while Intercept is set.
    /// </summary>
    public class HtmlContentViewIE : PopupHtmlViewIE
    {
        private HtmlContent _HtmlContent;

        [DefaultValue(false)]
        public bool Intercept { get; set; }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public HtmlContent HtmlContent
        {
            get { return _HtmlContent; }
            set
            {
                _HtmlContent = value;
                ProcessedHtml = Process(value);
                Actions = value == null ? null : value.Actions;
                PopupHtml = ProcessedHtml;
            }
        }

        /// <summary>
        /// The content's HTML with each image source that names a blob pointing at that blob's file.
        /// </summary>
        [Browsable(false)]
        public String ProcessedHtml { get; private set; }

        private static String Process(HtmlContent content)
        {
            if (content == null) return null;
            String html = content.Html;
            if (String.IsNullOrEmpty(html) || content.Blobs == null || content.Blobs.Count == 0) return html;
            String folder = Path.Combine(Path.GetTempPath(), "Renvetro.HtmlContent", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            int index = 0;
            foreach (var blob in content.Blobs)
            {
                String file = Path.Combine(folder, (index++) + Path.GetExtension(blob.Key));
                File.WriteAllBytes(file, blob.Value);
                html = Regex.Replace(html, @"(src\s*=\s*[""']?)" + Regex.Escape(blob.Key) + @"(?=[""'\s>])",
                    "${1}" + new Uri(file).AbsoluteUri, RegexOptions.IgnoreCase);
            }
            return html;
        }

        protected override bool OnLinkClicked(Uri url)
        {
            return Intercept && base.OnLinkClicked(url);
        }
    }
}
