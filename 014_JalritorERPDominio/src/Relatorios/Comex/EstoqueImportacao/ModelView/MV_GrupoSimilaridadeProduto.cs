/*
 * Row shape filled by the stock analysis SQL, one row per product and process status; the property
 * names must match the query's column aliases for the mapping to work.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.EstoqueImportacao.ModelView
{
    public class MV_GrupoSimilaridadeProduto
    {
        public String GrupoSimilaridade { get; set; }
        public int CodProdutos { get; set; }
        public String Produto { get; set; }
        public String Marca { get; set; }
        public String Status { get; set; }
        public decimal QuantidadeProcessos { get; set; }
        public decimal QuantidadeCompras { get; set; }
        public decimal QuantidadeVendas { get; set; }
        public decimal QuantidadeEstoque { get; set; }
        public decimal QuantidadeDisponivel { get; set; }
    }
}
