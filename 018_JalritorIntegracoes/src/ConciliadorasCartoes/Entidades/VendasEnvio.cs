/*
 * Outgoing sale record: document id, company code, sale date, authorization, installment count,
 * amount, card brand and operator codes, and the linked title codes.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    public class VendasEnvio
    {
        public int IdDocumento { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime DataVenda { get; set; }
        public string Autorizacao { get; set; }
        public int QuantidadeParcelasVenda { get; set; }
        public decimal ValorVenda { get; set; }
        public string CodigoBandeira { get; set; }
        public string CodigoOperadora { get; set; }

        /// <summary>
        /// No constructor creates this list, so it is null until assigned.
        /// </summary>
        public List<int> CodigosTitulos { get; set; }
    }
}
