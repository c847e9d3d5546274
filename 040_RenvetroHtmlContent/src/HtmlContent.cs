/*
 * Bundles an HTML string with string-keyed event handlers and byte-array blobs, naming Html as the
 * default property for designers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Renvetro.Events;

namespace Renvetro.HtmlContent
{
    [DefaultProperty(nameof(Html))]
    public class HtmlContent
    {
        public String Html;
        public Dictionary<String, IEventHandler<EventArgs>> Actions;
        public Dictionary<String, Byte[]> Blobs;
        /// <summary>
        /// Leaves Html null; both constructors create empty dictionaries, so Actions and Blobs are
        /// non-null until reassigned.
        /// </summary>
        public HtmlContent()
        {
            Actions = new Dictionary<String, IEventHandler<EventArgs>>();
            Blobs = new Dictionary<String, Byte[]>();
        }
        public HtmlContent(String Html)
        {
            Actions = new Dictionary<String, IEventHandler<EventArgs>>();
            Blobs = new Dictionary<String, Byte[]>();
            this.Html = Html;
        }
    }
}
