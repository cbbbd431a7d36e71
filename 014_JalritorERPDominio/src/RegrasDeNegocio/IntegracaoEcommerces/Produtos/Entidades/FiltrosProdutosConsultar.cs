// The filters of the listing of the products to integrate with a store, from the ERP's screen or
// from the PDV sync.
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public class FiltrosProdutosConsultar
    {
        public Origem Origem { get; set; }
        public Tipo TipoProdutos { get; set; }
        public Situacao Situacao { get; set; }
        /// <summary>
        /// A stock comparison against zero; unset (0) leaves stock out of the filter.
        /// </summary>
        public Operadores Operadores { get; set; }
        public bool ForcarDisponivel { get; set; }
        /// <summary>
        /// Above 0, the grade variants of that product are listed.
        /// </summary>
        public int CodProdutosPai { get; set; }
        public int CodProdutos { get; set; }
        public string Pesquisa { get; set; }
        public string Referencia { get; set; }
        public string CodigoIntegracao { get; set; }
        public string PesquisaLoteGrade { get; set; }
        public bool ProdutoComImagem { get; set; }
        public int CodCategorias { get; set; }
        public List<int> CodProdutosGrupos { get; set; } = new List<int>();
        public int CodProdutosMarcas { get; set; }
        public bool ApenasIntegrados { get; set; }
        public bool EnviarApenasProdutosGradesAssociados { get; set; }
        public bool SomenteComErros { get; set; }
    }
}
