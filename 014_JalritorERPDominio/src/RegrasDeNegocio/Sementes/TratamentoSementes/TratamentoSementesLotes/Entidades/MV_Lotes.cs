/*
 * Lot row for the seed-treatment screens, filtered by MV_LotesFiltros. Unlike the additive-term
 * MV_Lotes, the company and product codes here are nullable.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TratamentoSementes.TratamentoSementesLotes.Entidades
{
    public class MV_Lotes
    {
        public int Cod { get; set; }
        /// <summary>
        /// A null code never equals a positive filter code, so such lots drop out when that filter
        /// applies.
        /// </summary>
        public int? CodEmpresas { get; set; }
        public int? CodProdutos { get; set; }
        public string DescricaoLote { get; set; }
        public string Safra { get; set; }
        public string Lote { get; set; }
        public bool LoteSelecionado { get; set; }
        public int CodLote { get; set; }
        public decimal Saldo { get; set; }
        public decimal QuantidadeLote { get; set; }
        public decimal QuantidadeTratada { get; set; }
        public decimal QuantidadesTratadasLotes { get; set; }
        public DateTime? DataTratamento { get; set; }
        public int? CodSementesTratamentos { get; set; }
    }
}
