// One grade variant of a product (grade type 0 for a product without grade) with its link to the
// store and its stock.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class MV_ProdutosVarianteIntegrar
    {
        public int CodProdutos { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public string DescricaoGrade { get; set; }
        public string DescricaoLinhaGrade { get; set; }
        public string DescricaoColunaGrade { get; set; }
        public string DescricaoLinhaMercadoLivreGrade { get; set; }
        public string DescricaoColunaMercadoLivreGrade { get; set; }
        public string DescricaoLinhaMagentoGrade { get; set; }
        public string DescricaoColunaMagentoGrade { get; set; }
        public string Linha { get; set; }
        public string Coluna { get; set; }
        public decimal Estoque { get; set; }
        public string CodigoBarra { get; set; }
        /// <summary>
        /// The link of the variant to the store (its row and its code there); 0 and empty when not
        /// linked yet.
        /// </summary>
        public int CodProdutosEcommerceVariantes { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public int CodigoVariacaoIntegracao { get; set; }
        /// <summary>
        /// Set by the integrations on the variants the selection names, the only ones they may
        /// delete.
        /// </summary>
        public bool GradeAtualizacao { get; set; }
    }
}
