/*
 * Exposes MySettings.Default through a static Settings property on a Visual Basic standard module,
 * so the shared settings instance is reached as My.Settings.
 */
namespace BeldeNo.Windows.Forms.My {
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::BeldeNo.Windows.Forms.My.MySettings Settings {
            get {
                return global::BeldeNo.Windows.Forms.My.MySettings.Default;
            }
        }
    }
}
#pragma warning restore 1591
