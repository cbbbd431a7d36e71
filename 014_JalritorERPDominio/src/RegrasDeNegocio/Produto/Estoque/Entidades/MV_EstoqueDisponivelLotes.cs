/*
 * Holds the available quantity of one lot of a stock product, with an expiry date that is null
 * when absent.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_EstoqueDisponivelLotes
    {
        public int CodProdutosEstoque { get; set; }
        public string Lote { get; set; }
        public decimal Quantidade { get; set; }
        public DateTime? Validade { get; set; }
    }
}
