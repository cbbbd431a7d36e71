// The project's application settings that the Fusiontrak SOAP proxies read their address from
// (the web references' URL settings). The addresses come from the host application's
// configuration (applicationSettings, section Jalritor.Integracoes.Properties.Settings); none is
// built in.
namespace Jalritor.Integracoes.Properties
{
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Jalritor_Integracoes_Fusion_FusiontrakWSService
        {
            get
            {
                return ((string)(this["Jalritor_Integracoes_Fusion_FusiontrakWSService"]));
            }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Jalritor_Integracoes_br_com_fusiondms_homologacao_FusiontrakWSService
        {
            get
            {
                return ((string)(this["Jalritor_Integracoes_br_com_fusiondms_homologacao_FusiontrakWSService"]));
            }
        }
    }
}
