namespace EVRITRO.LegoRcx.RoverBotSampleVB.My {
    
    
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {
        
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::EVRITRO.LegoRcx.RoverBotSampleVB.Settings Settings {
            get {
                return global::EVRITRO.LegoRcx.RoverBotSampleVB.Settings.Default;
            }
        }
    }
}
