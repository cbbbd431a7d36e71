/*
 * A mutable record that holds the values to write for a product: an Editar flag, keys, and
 * integration codes with their descriptions.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.Produtos.Entidades
{
    public class MV_AurynProdutosGravar
    {
        /// <summary>
        /// As a plain bool, Editar defaults to false when a caller does not set it.
        /// </summary>
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int CodigoIntegracaoProduto { get; set; }
        public string DescricaoProduto { get; set; }
        /// <summary>
        /// Unlike CodigoIntegracaoProduto, this code and the Tamanho, Capa, Estojo, TipoPapel and
        /// SubtipoPapel codes are nullable, so each can stay null rather than 0.
        /// </summary>
        public int? CodigoIntegracaoModelo { get; set; }
        public string DescricaoModelo { get; set; }
        public int? CodigoIntegracaoTamanho { get; set; }
        public string DescricaoTamanho { get; set; }
        public int? CodigoIntegracaoCapa { get; set; }
        public string DescricaoCapa { get; set; }
        public int? CodigoIntegracaoEstojo { get; set; }
        public string DescricaoEstojo { get; set; }
        /// <summary>
        /// Valor is decimal, so amounts keep exact base-10 digits.
        /// </summary>
        public decimal Valor { get; set; }
        public int? CodIntegracaoTipoPapel { get; set; }
        public string DescricaoTipoPapel { get; set; }
        public int? CodIntegracaoSubtipoPapel { get; set; }
        public string DescricaoSubtipoPapel { get; set; }
    }
}
