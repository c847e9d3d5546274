/*
 * Maps string keys to HtmlContent entries; keys compare case-sensitively, and Add throws on
 * duplicates.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using Renvetro.Events;

namespace Renvetro.HtmlContent
{
    public class HtmlContentCollection : Dictionary<String, HtmlContent>
    {
        [DebuggerNonUserCode()]
        public HtmlContentCollection() : base()
        {
        }
    }
}
