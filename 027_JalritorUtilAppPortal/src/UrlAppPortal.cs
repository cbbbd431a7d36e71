using System.Configuration;

namespace Jalritor.Util.AppPortal
{
    /// <summary>
    /// Addresses of the App Portal API that every portal client calls: the base address and the
    /// path of each service under it (the client joins them as base + path). Each one is read from
    /// the application settings under the property's name, falling back to a portal on this
    /// machine and the paths below.
    /// </summary>
    public class UrlAppPortal
    {
        /// <param name="producao">true for the portal in production (setting UrlApiAppPortal), false for
        /// its homologation address (setting UrlApiAppPortalHomologacao).</param>
        public UrlAppPortal(bool producao)
        {
            UrlApiAppPortal = producao
                ? Configuracao("UrlApiAppPortal", "http://127.0.0.1:8095/")
                : Configuracao("UrlApiAppPortalHomologacao", "http://127.0.0.1:8096/");
        }

        protected string UrlApiAppPortal { get; private set; }
        protected string UrlLicenca => Configuracao(nameof(UrlLicenca), "api/Licenca");
        protected string UrlVersaoMobile => Configuracao(nameof(UrlVersaoMobile), "api/Versao/Mobile");
        protected string UrlVersaoAplicativoBuild => Configuracao(nameof(UrlVersaoAplicativoBuild), "api/Versao/AplicativoBuild");
        protected string UrlVersaoV5 => Configuracao(nameof(UrlVersaoV5), "api/Versao/V5");
        protected string UrlTributacao_ClassificacaoTributaria => Configuracao(nameof(UrlTributacao_ClassificacaoTributaria), "api/Tributacao/ClassificacaoTributaria");
        protected string UrlTributacao_NCM => Configuracao(nameof(UrlTributacao_NCM), "api/Tributacao/NCM");
        protected string UrlAgrotoxicos_Cultura => Configuracao(nameof(UrlAgrotoxicos_Cultura), "api/Agrotoxicos/Cultura");
        protected string UrlAgrotoxicos_Diagnostico => Configuracao(nameof(UrlAgrotoxicos_Diagnostico), "api/Agrotoxicos/Diagnostico");
        protected string UrlAgrotoxicos_Produto => Configuracao(nameof(UrlAgrotoxicos_Produto), "api/Agrotoxicos/Produto");
        protected string UrlAgrotoxicos_ProdutoCultura => Configuracao(nameof(UrlAgrotoxicos_ProdutoCultura), "api/Agrotoxicos/ProdutoCultura");
        protected string UrlAgrotoxicos_Receita => Configuracao(nameof(UrlAgrotoxicos_Receita), "api/Agrotoxicos/Receita");
        protected string UrlAgrotoxicos_TipoAplicacao => Configuracao(nameof(UrlAgrotoxicos_TipoAplicacao), "api/Agrotoxicos/TipoAplicacao");
        protected string UrlAgrotoxicos_UnidadeMedida => Configuracao(nameof(UrlAgrotoxicos_UnidadeMedida), "api/Agrotoxicos/UnidadeMedida");

        private static string Configuracao(string chave, string padrao)
        {
            var valor = ConfigurationManager.AppSettings[chave];
            return string.IsNullOrEmpty(valor) ? padrao : valor;
        }
    }
}
