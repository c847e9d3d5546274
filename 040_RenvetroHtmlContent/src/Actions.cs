/*
 * Maps string keys to event handlers; keys compare case-sensitively, and Add throws on duplicates.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Renvetro.Events;

namespace Renvetro.HtmlContent
{
    public class Actions : Dictionary<String, IEventHandler<EventArgs>>
    {
        [DebuggerNonUserCode()]
        public Actions() : base()
        {
        }
    }
}
