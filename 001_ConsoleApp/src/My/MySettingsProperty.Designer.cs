namespace ConsoleApp.My {
    
    
    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {
        
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::ConsoleApp.My.MySettings Settings {
            get {
                return global::ConsoleApp.My.MySettings.Default;
            }
        }
    }
}
