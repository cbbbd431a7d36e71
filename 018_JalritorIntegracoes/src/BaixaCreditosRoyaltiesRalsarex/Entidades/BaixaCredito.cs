/*
 * Input of a credit debit; the debit call fills IDBaixaCredito from the API result on success.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades
{
    public class BaixaCredito
    {
        public string CNPJEmpresa { get; set; }
        public string CNPJEmpresaMatriz { get; set; }
        public string DocumentoCliente { get; set; }
        public int? Quantidade { get; set; }
        public string Usuario { get; set; }
        public string IDBaixaCredito { get; set; }
    }
}
