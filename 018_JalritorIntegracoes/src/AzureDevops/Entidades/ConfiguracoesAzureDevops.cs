/*
 * Connection settings read by every integration class: the base URL, the token sent as basic
 * authentication, and the organization and project that begin each endpoint path.
 */
namespace Jalritor.Integracoes.AzureDevops.Entidades
{
    public class ConfiguracoesAzureDevops
    {
        public string UrlBase
        {
            get;
            set;
        }
        public string TokenAcesso
        {
            get;
            set;
        }
        public string Organizacao
        {
            get;
            set;
        }
        public string Projeto
        {
            get;
            set;
        }
    }
}
