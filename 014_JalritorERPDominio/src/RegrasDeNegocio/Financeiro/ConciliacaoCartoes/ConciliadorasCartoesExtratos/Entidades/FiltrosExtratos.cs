/*
 * Filter criteria for card-statement queries: conciliadora, a date range, transaction ids,
 * companies and one card-brand code.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades
{
    public class FiltrosExtratos
    {
        public ConciliadoraCartao Conciliadora { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public List<string> IdsTransacao { get; set; }
        public List<int> CodEmpresas { get; set; }
        public int CodBandeirasCartao { get; set; }
        /// <summary>
        /// Nullable, so the situation can be left unset.
        /// </summary>
        public bool? Situacao { get; set; }
    }
}
