/*
 * Header row for the pre-listing report; PreListagemPostagem.GerarImpressao wraps one instance in
 * a single-item list. DataCriacaoPLP is a string, so the caller chooses its format.
 */
namespace Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem.ModelView
{
    public class MV_PreListagemPostagem
    {
        public int Cod { get; set; }
        public string IDPLP { get; set; }
        public string NumeroContrato { get; set; }
        public string CodigoAdministrativo { get; set; }
        public string NumeroCartaoPostagem { get; set; }
        public string RazaoSocialEmpresa { get; set; }
        public string EnderecoEmpresa { get; set; }
        public string EnderecoEmpresa2 { get; set; }
        public string TelefoneEmpresa { get; set; }
        public int QuantidadeObjetosPLP { get; set; }
        public string DataCriacaoPLP { get; set; }
    }
}
