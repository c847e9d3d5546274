namespace Renvetro.Data.Fenbetix.Excel.My {
    /// <summary>
    ///The My objects the project's code reaches through MyProject (only Computer is used).
    /// </summary>
    [global::Microsoft.VisualBasic.HideModuleNameAttribute(), global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal static class MyProject {
        private static readonly MyComputer computer = new MyComputer();

        internal static MyComputer Computer {
            get {
                return computer;
            }
        }
    }
}
