using System.CodeDom.Compiler;
using System.Diagnostics;
using System.ComponentModel;
using Microsoft.VisualBasic;

namespace Renvetro.HtmlContent.My
{
    // この MyComputer ファイルによって「マイ コンピュータ」オブジェクト内で
    // ディスク、ファイルシステム、レジストリアクセスなどのさまざまな機能にアクセスできるようになります。
    [GeneratedCode("MyTemplate", "8.0.0.0")]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {

        [EditorBrowsable(EditorBrowsableState.Never), DebuggerHidden()]
        public MyComputer() : base()
        {
        }
    }
}
