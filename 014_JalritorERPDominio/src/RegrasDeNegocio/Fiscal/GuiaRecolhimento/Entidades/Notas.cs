/*
 * Holds one invoice row for a payment guide: its identity, date and parties, the company, client
 * and favoured UFs, and the ICMS ST, DIFAL and FCP amounts. It also carries a numeric situation
 * and a reason text.
 */
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades
{
    public class Notas
    {
        public int Cod { get; set; }

        public int CodEmpresas { get; set; }

        public int CodClientes { get; set; }

        public string UFFavorecida { get; set; }

        public long Numero { get; set; }

        public int CodGuiaIcms { get; set; }

        public DateTime DataEmissao { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public string Cliente { get; set; }

        public decimal ValorNF { get; set; }

        public decimal ValorICMSST { get; set; }

        public decimal ValorDIFAL { get; set; }

        public decimal ValorFCPDIFAL { get; set; }

        public decimal ValorFCPST { get; set; }

        public string UFEmpresa { get; set; }

        public string UFCliente { get; set; }

        public int Situacao { get; set; }

        public string Motivo { get; set; }

        /// <summary>
        /// TipoTributo is nullable here, unlike in FiltrosPesquisaGuiaRecolhimento, so a row can
        /// carry no tax type at all.
        /// </summary>
        public TipoICMS? TipoTributo { get; set; }
    }
}
