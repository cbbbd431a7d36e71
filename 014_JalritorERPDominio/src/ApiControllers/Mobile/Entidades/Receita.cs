/*
 * Recipe row tying a crop, a product and an application type together, plus diagnostic rows that
 * point to it through CodReceita and carry a maximum number of applications.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    public class Receita
    {
        public int Cod { get; set; }
        public int CodCultura { get; set; }
        public int CodProduto { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }
    }

    public class ReceitaDiagnostico
    {
        public int Cod { get; set; }
        public int CodReceita { get; set; }
        public string Diagnostico { get; set; }
        public int QuantidadeMaximaAplicacoes { get; set; }
    }
}
