using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;

namespace Renvetro.HtmlContent
{
    /// <summary>
    /// Shows HTML in the web browser control. Links the page follows are handed to OnLinkClicked,
    /// except web links when ResourceSchema is http, which the browser follows itself.
    /// </summary>
    [DefaultProperty(nameof(Html))]
    public class HtmlViewIE : UserControl
    {
        public enum EnumResourceSchema
        {
            None,
            http
        }

        protected readonly WebBrowser Browser;
        private String _Html;

        public HtmlViewIE()
        {
            Browser = new WebBrowser();
            Browser.Dock = DockStyle.Fill;
            Browser.Navigating += Browser_Navigating;
            Controls.Add(Browser);
        }

        [DefaultValue(EnumResourceSchema.None)]
        public EnumResourceSchema ResourceSchema { get; set; }

        /// <summary>
        /// The HTML shown; kept here as given, since the browser may hand back another form of it.
        /// </summary>
        [DefaultValue(null)]
        public String Html
        {
            get { return _Html; }
            set
            {
                _Html = value;
                Browser.DocumentText = value ?? String.Empty;
            }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public String DocumentText
        {
            get { return Browser.DocumentText; }
            set { Browser.DocumentText = value; }
        }

        public void Print()
        {
            Browser.Print();
        }

        private void Browser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            // Setting DocumentText loads about:blank first; that is the page itself.
            if (e.Url == null || e.Url.Scheme == "about") return;
            if (ResourceSchema == EnumResourceSchema.http && (e.Url.Scheme == Uri.UriSchemeHttp || e.Url.Scheme == Uri.UriSchemeHttps)) return;
            e.Cancel = OnLinkClicked(e.Url);
        }

        /// <summary>
        /// Returns True when the link was handled here and the browser must stay on the page. Web and
        /// mail links open outside.
        /// </summary>
        protected virtual bool OnLinkClicked(Uri url)
        {
            if (url.Scheme == Uri.UriSchemeHttp || url.Scheme == Uri.UriSchemeHttps || url.Scheme == Uri.UriSchemeMailto)
            {
                Process.Start(url.AbsoluteUri);
                return true;
            }
            return false;
        }
    }
}
