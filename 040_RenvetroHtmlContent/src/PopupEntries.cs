using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace Renvetro.HtmlContent
{
    /// <summary>
    /// The HTML of each popup, keyed by the name a "popup:" link gives.
    /// </summary>
    public class PopupEntries : Dictionary<String, String>
    {
        [DebuggerNonUserCode()]
        public PopupEntries() : base()
        {
        }
    }
}
