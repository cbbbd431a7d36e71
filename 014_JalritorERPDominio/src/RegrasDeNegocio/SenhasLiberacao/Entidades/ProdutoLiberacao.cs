/*
 * Plain data carrier for one product's prices in a discount check.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades
{
    public class ProdutoLiberacao
    {
        public int CodProdutos { get; set; }
        public int CodigoItemOuSequencia { get; set; }
        public decimal PrecoTabela { get; set; }
        public decimal PrecoVenda { get; set; }
        public decimal PrecoMinimo { get; set; }
        /// <summary>
        /// Overwritten by ValidarPercentualDescontoMaximoSenhaLiberacao, which computes it from
        /// PrecoTabela and PrecoVenda.
        /// </summary>
        public decimal PercentualDescontoProduto { get; set; }
        public decimal DescontoUnitarioSenhaLiberacao { get; set; }
        public bool AplicouPrecoCliente { get; set; }
    }
}
