namespace Jalritor.Integracoes.Agrotoxicos.SIDAGO.Entidades
{
    internal class ConfiguracoesSIDAGO
    {
        public byte TipoAmbiente { get; set; } //Tabela AgrotoxicosTiposAmbiente
        public string Usuario
        {
            get
            {
                return "00000000000000";
            }
        }
        public string Chave { get; set; }

        public string UrlBase
        {
            get
            {
                if (TipoAmbiente == 1) //Se autenticação for pelo servidor de produção
                    return "https://sidago.agrodefesa.go.gov.br/webservice/";
                else // Assume-se a homologação por default
                    return "https://qa.agrodefesa.go.gov.br/webservice/";
            }
        }
    }
}
