namespace Renvetro.Data.Fenbetix.Excel.My{
    /// <summary>
    ///MyComputer compiler generated type
    ///to enable project properties My templates and template code.  
    ///This type as been moved from Computer.Designer.vb to ApplicationEvents.vb
    ///Developers should add functionally in ApplicationEvents.vb not Computer.Designer.vb
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute(), global::System.Runtime.CompilerServices.CompilerGeneratedAttribute(), global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0"), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer {
        
        [global::System.Diagnostics.DebuggerHiddenAttribute(), global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() {
        }
    }
}
