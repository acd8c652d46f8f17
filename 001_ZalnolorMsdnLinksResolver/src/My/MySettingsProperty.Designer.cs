namespace Zalnolor.MsdnLinksResolver.My
{
    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    sealed class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::Zalnolor.MsdnLinksResolver.My.MySettings Settings
        {
            get
            {
                return global::Zalnolor.MsdnLinksResolver.My.MySettings.Default;
            }
        }
    }
}
