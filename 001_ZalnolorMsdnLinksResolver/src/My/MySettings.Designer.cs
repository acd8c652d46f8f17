namespace Zalnolor.MsdnLinksResolver.My
{
    /// <summary>
    /// Application settings; the program's .config overrides the defaults.
    /// </summary>
    sealed class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = (MySettings)global::System.Configuration.SettingsBase.Synchronized(new MySettings());

        public static MySettings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        /// <summary>
        /// Address of the MTPS content web service.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://services.msdn.microsoft.com/ContentServices/ContentService.asmx")]
        public string Zalnolor_MsdnLinksResolver_com_microsoft_msdn_services_ContentService
        {
            get
            {
                return (string)this["Zalnolor_MsdnLinksResolver_com_microsoft_msdn_services_ContentService"];
            }
        }
    }
}
