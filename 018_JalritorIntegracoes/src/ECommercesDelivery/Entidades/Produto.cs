/*
 * Product as sent to a delivery platform: its code in the system and on the platform, description,
 * price and discount, group and group codes, unit of measure, maximum flavours and crusts, stock,
 * a delete flag and an error message.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class Produto
    {
        /// <summary>
        /// Creates the complement and pizza lists, the image and the complement groups, so none of
        /// them is null on a new instance.
        /// </summary>
        public Produto()
        {
            Complementos = new List<ProdutoOpcionais>();
            Pizzas = new List<ProdutoOpcionais>();
            Imagem = new ProdutoImagem();
            GruposComplementos = new List<ProdutoGrupoComplemento>();
        }

        /// <summary>
        /// Nullable, unlike CodProduto, so a product can exist without this code.
        /// </summary>
        public int? CodProdutoECommerce { get; set; }
        public int CodProduto { get; set; }
        public string Descricao { get; set; }
        public string Observacoes { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal Desconto { get; set; }
        public int CodProdutoGrupo { get; set; }
        public bool Ativo { get; set; }
        public string CodigoProdutoIntegracao { get; set; }
        public string CodigoProdutoGrupoIntegracao { get; set; }
        public string CodigoProdutoGrupoVinculo { get; set; }
        public int CodUnidadeMedida { get; set; }
        public string SiglaUnidadeMedida { get; set; }
        public string DescricaoUnidadeMedida { get; set; }
        public int QuantidadeMaximaSabores { get; set; }
        public int QuantidadeMaximaBordas { get; set; }
        public bool Excluir { get; set; }
        public string MensagemErro { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        /// <summary>
        /// Complements and pizza parts share the ProdutoOpcionais type and are kept in separate
        /// lists.
        /// </summary>
        public List<ProdutoOpcionais> Complementos { get; set; }
        public List<ProdutoOpcionais> Pizzas { get; set; }
        public ProdutoImagem Imagem { get; set; }
        public List<ProdutoGrupoComplemento> GruposComplementos { get; set; }
    }
}
