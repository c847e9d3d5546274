/*
 * Event data that pairs a Uri with the inherited Cancel flag, letting handlers veto an action.
 */
using System;
using System.ComponentModel;

namespace Renvetro.HtmlContent
{
    public class ActionEventArgs : CancelEventArgs
    {
        public Uri Url;

        public ActionEventArgs(Uri Url)
        {
            this.Url = Url;
        }
    }
}
