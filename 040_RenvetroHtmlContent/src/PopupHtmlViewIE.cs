using System;
using System.Collections.Generic;
using System.ComponentModel;
using Renvetro.Events;

namespace Renvetro.HtmlContent
{
    /// <summary>
    /// An HtmlViewIE whose "popup:Name" links show the entry Name of Popups in a Popup window, and
    /// whose "action:Name" links call the handler Name of Actions.
    /// </summary>
    public class PopupHtmlViewIE : HtmlViewIE
    {
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public PopupEntries Popups { get; set; }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public Dictionary<String, IEventHandler<EventArgs>> Actions { get; set; }

        /// <summary>
        /// The HTML whose popup and action links this view answers; it is shown as Html.
        /// </summary>
        [DefaultValue(null)]
        public String PopupHtml
        {
            get { return Html; }
            set { Html = value; }
        }

        protected override bool OnLinkClicked(Uri url)
        {
            String name = Uri.UnescapeDataString(url.OriginalString.Substring(url.Scheme.Length + 1));
            if (url.Scheme == "popup")
            {
                String text;
                if (Popups != null && Popups.TryGetValue(name, out text))
                {
                    Popup popup = new Popup();
                    popup.PopupText = text;
                    popup.Show(this);
                }
                return true;
            }
            if (url.Scheme == "action")
            {
                IEventHandler<EventArgs> handler;
                if (Actions != null && Actions.TryGetValue(name, out handler))
                    handler.HandleEvent(this, new ActionEventArgs(url));
                return true;
            }
            return base.OnLinkClicked(url);
        }
    }
}
