using System;

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.CompraVendaEntregaFutura
{
    /// <summary>
    /// One movement (delivery, returned delivery or returned balance) of a future-delivery
    /// invoice item, with the original invoice (…Origem) it belongs to.
    /// </summary>
    [System.Serializable]
    public class MV_CompraVendaFuturaMovimento
    {
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public int? CodVendedores { get; set; }
        public int? CodVendedoresAuxiliar { get; set; }

        public int CodNotasOrigem { get; set; }
        public long NumeroNotaOrigem { get; set; }
        public DateTime DataOrigem { get; set; }
        public int CodNaturezaOperacaoOrigem { get; set; }
        public string NaturezaOperacaoOrigem { get; set; }
        public decimal ValorOrigem { get; set; }
        /// <summary>
        /// The quantity bought or sold for future delivery on the original invoice item.
        /// </summary>
        public decimal QuantidadeVendaFutura { get; set; }

        public int CodNotas { get; set; }
        public long NumeroNota { get; set; }
        public DateTime Data { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string NaturezaOperacao { get; set; }

        public int? CodProdutos { get; set; }
        public string Produto { get; set; }
        public string UnidadeProduto { get; set; }
        public int? CodProdutosGrupos { get; set; }
        public int? CodProdutosMarcas { get; set; }

        public decimal Quantidade { get; set; }
        public decimal Valor { get; set; }

        /// <summary>
        /// A TIPOMOVIMENTO value.
        /// </summary>
        public int TipoMovimento { get; set; }
        /// <summary>
        /// True for returns (of a delivery or of the pending balance), whose value counts negative.
        /// </summary>
        public bool? Devolucao { get; set; }
        /// <summary>
        /// 0 purchase, 1 sale (TAB_ProdutosVendaCompraFutura.Tipo).
        /// </summary>
        public int TipoCompraVenda { get; set; }
        public string Situacao { get; set; }
    }
}
