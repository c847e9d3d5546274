namespace Renvetro.Data.Fenbetix.Excel.My{
    /// <summary>
    ///MyApplication compiler generated type is merely a placeholder defintion
    ///to enable project properties My templates and template code.  This
    ///placeholder should never be deleted, otherwise intellisense and
    ///template code support for the My namespace will be degraded in VB.
    ///
    ///If you ever want to modifiy the contents of this type disregard
    ///the values here as they have no impact on the compiler generated
    ///type upon build of the application.  Instead use the My Extensibility
    ///framework to add functionality to the My namespace.
    ///
    ///Further information on using the My Extensibility framework to
    ///develop VB applications can in the MSDN under
    ///"Development Center for Visual Basic Power Packs".
    ///</summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.CompilerGeneratedAttribute(), global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0"), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyApplication : global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase {
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
        public MyApplication() {
        }
    }
}
