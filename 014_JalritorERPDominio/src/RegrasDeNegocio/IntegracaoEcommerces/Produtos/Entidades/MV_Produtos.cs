// One product, or one grade variant of it (CodProdutosGradeTipo above 0), with its link to the store
// and, when asked, its available stock.
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class MV_Produtos
    {
        public int Cod { get; set; }
        public int CodProdutosGradeTipo { get; set; }
        public string Produto { get; set; }
        public string DescricaoEcommerce { get; set; }
        public string Referencia { get; set; }
        public string Texto { get; set; }
        public string DescricaoReduzida { get; set; }
        public string Observacoes { get; set; }
        public string GrupoSimilaridade { get; set; }
        public int CodCategorias { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodProdutosMarcas { get; set; }
        public bool Ativo { get; set; }
        public int ControlarGrade { get; set; }
        public int CodProdutosGrade { get; set; }
        public int CodProdutosECommerce { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        /// <summary>
        /// The grade variant's line and column ("P Azul"); empty for a whole product.
        /// </summary>
        public string Grade { get; set; }
        public bool Integrado { get; set; }
        public string ErroIntegracao { get; set; }
        public DateTime? DataIntegracao { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        public decimal Disponivel { get; set; }
    }
}
