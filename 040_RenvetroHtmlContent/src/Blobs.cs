/*
 * Maps string keys to byte arrays, comparing keys case-sensitively by default.
 */
using System.Collections.Generic;
using System.Diagnostics;

namespace Renvetro.HtmlContent
{
    public class Blobs : System.Collections.Generic.Dictionary<string, byte[]>
    {
        [DebuggerNonUserCode()]
        public Blobs() : base()
        {
        }
    }
}
