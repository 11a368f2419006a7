/*
 * Exposes the shared settings object through one static Settings property, which returns
 * MySettings.Default on every read so callers reach a single instance.
 */
namespace dsmStab.My
{
    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal static class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::dsmStab.My.MySettings Settings
        {
            get
            {
                return global::dsmStab.My.MySettings.Default;
            }
        }
    }
}
