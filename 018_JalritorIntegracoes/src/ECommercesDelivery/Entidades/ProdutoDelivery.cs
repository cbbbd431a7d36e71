/*
 * Product record that combines local codes, integration codes, unit of measure, price, discount,
 * image path and two lists of optional items. Both lists are created by the constructor, so they
 * start empty rather than null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoDelivery
    {
        public ProdutoDelivery()
        {
            ListaProdutoAdicionaisDelivery = new List<ProdutoOpcionaisDelivery>();
            ListaProdutoPizzaDelivery = new List<ProdutoOpcionaisDelivery>();
        }

        /// <summary>
        /// Nullable, so a new instance starts with null here rather than zero.
        /// </summary>
        public int? CodProdutoECommerce { get; set; }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public int CodProduto { get; set; }

        public string Descricao { get; set; }

        public string Observacoes { get; set; }

        public decimal ValorUnitario { get; set; }

        public decimal Desconto { get; set; }

        public int CodProdutoGrupo { get; set; }

        public bool Ativo { get; set; }

        public int CodigoProdutoIntegracao { get; set; }

        public int CodigoProdutoGrupoIntegracao { get; set; }

        public int CodUnidadeMedida { get; set; }

        public string SiglaUnidadeMedida { get; set; }

        public string DescricaoUnidadeMedida { get; set; }

        /// <summary>
        /// Nullable, so an unset limit is null and stays distinct from a limit of zero.
        /// </summary>
        public int? QuantidadeMaximaSabores { get; set; }

        public bool Excluir { get; set; }

        public string MensagemErro { get; set; }

        public string CaminhoImagem { get; set; }

        public bool ProdutoGrupoIntegrado { get; set; }

        public List<ProdutoOpcionaisDelivery> ListaProdutoAdicionaisDelivery { get; set; }

        /// <summary>
        /// Holds the same element type as the additions list, ProdutoOpcionaisDelivery.
        /// </summary>
        public List<ProdutoOpcionaisDelivery> ListaProdutoPizzaDelivery { get; set; }
    }
}
