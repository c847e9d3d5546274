namespace Renvetro.Data.Fenbetix.Excel.My{
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute(), global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0"), global::Microsoft.VisualBasic.HideModuleNameAttribute(), global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {
        
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::Renvetro.Data.Fenbetix.Excel.My.MySettings Settings {
            get {
                return global::Renvetro.Data.Fenbetix.Excel.My.MySettings.Default;
            }
        }
    }
}
