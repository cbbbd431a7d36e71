/*
 * Holds ICMS settings keyed by product, company and state: CST or CSOSN, base percentage, rates,
 * MVA, CFOP, message and benefit code. Nothing here enforces that this key is unique, and Venda
 * stores these in a plain list.
 */
namespace Jalritor.Impostos.Cadastros
{
    public class ProdutoICMS
    {
        public int CodProduto { get; set; }
        public int CodEmpresa { get; set; }
        public string Estado { get; set; }
        public string CST { get; set; }
        public string CSOSN { get; set; }
        public decimal PercentualBaseCalculoICMS { get; set; }
        public decimal AliquotaICMS { get; set; }
        public decimal AliquotaICMSInterna { get; set; }
        public decimal MVA { get; set; }
        public string Mensagem { get; set; }
        public string CFOP { get; set; }
        public decimal AliquotaICMSDiferido { get; set; }
        /// <summary>
        /// Aliquota do fundo de combate à pobreza
        /// </summary>
        public decimal AliquotaICMSFCP { get; set; }
        public string CodigoBeneficioFiscal { get; set; }
    }
}
