using System.CodeDom.Compiler;
using System.ComponentModel;
using Microsoft.VisualBasic;
using System.Diagnostics;

namespace Renvetro.HtmlContent.My
{
    // カレントアプリケーションをカプセル化するクラスを表します
    [GeneratedCode("MyTemplate", "8.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
    {
        [DebuggerNonUserCode()]
        public MyApplication()
        {
        }
    }
}
