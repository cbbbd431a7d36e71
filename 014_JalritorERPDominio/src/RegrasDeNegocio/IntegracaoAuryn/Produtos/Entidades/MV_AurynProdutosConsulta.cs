/*
 * A behaviour-free record of settable properties that pairs a product's keys and name with integer
 * integration codes and text for TipoProduto, Modelo, Tamanho, Capa and Estojo.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAuryn.Produtos.Entidades
{
    public class MV_AurynProdutosConsulta
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        /// <summary>
        /// Every integration code here is a plain int, so a code that was never set reads as 0, not
        /// null.
        /// </summary>
        public int CodigoIntegracaoProduto { get; set; }
        public string TipoProduto { get; set; }
        public int CodigoIntegracaoModelo { get; set; }
        public string Modelo { get; set; }
        public int CodigoIntegracaoTamanho { get; set; }
        public string Tamanho { get; set; }
        public int CodigoIntegracaoCapa { get; set; }
        public string Capa { get; set; }
        public int CodigoIntegracaoEstojo { get; set; }
        public string Estojo { get; set; }
    }
}
