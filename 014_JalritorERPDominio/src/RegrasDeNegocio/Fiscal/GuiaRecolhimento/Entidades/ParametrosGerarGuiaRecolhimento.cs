/*
 * Gathers the inputs for generating a tax payment guide for a set of invoices. These are the
 * company and invoice codes; the revenue, product and agreement data; the due and payment dates
 * and tax type; the GNRE and DARE environments with an API key and a certificate; and the settings
 * for an optional financial entry, split per invoice and cost centre in NotasCentrosCusto.
 */
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;
using System;
using System.Collections.Generic;
using System.Security.Cryptography.X509Certificates;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades
{
    /// <summary>
    /// Holds one invoice's amount for a cost centre. Valor always has a value, while the sub-centre
    /// code and the two invoice totals are nullable.
    /// </summary>
    public class NotasCentrosCusto
    {
        public int CodCentrosCusto { get; set; }
        public string CentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
        public string SubCentrosCusto { get; set; }
        public decimal  Valor { get; set; }
        public decimal? ValorCentrosCustoNF { get; set; }
        public decimal? ValorNF { get; set; }
        public int CodNotas { get; set; }
    }
    public class ParametrosGerarGuiaRecolhimento
    {
        /// <summary>
        /// Only NotasCentrosCusto is created here, so it starts empty and can be added to directly.
        /// CodNotas and the other reference-type members stay null until assigned.
        /// </summary>
        public ParametrosGerarGuiaRecolhimento()
        {
            NotasCentrosCusto = new List<NotasCentrosCusto>();
        }

        public int CodEmpresas { get; set; }

		public List<int> CodNotas { get; set; }

		public string ApiKeyDARE { get; set; }

		public string Receita { get; set; }

		public string CodigoProdutoPredominante { get; set; }

		public string DescricaoProdutoPredominante { get; set; }

		public string Convenio { get; set; }

		public DateTime DataVencimento { get; set; }

        public DateTime DataPagamento { get; set; }

        public TipoICMS TipoTributo { get; set; }

        public Ambiente AmbienteGNRE { get; set; }

        public Ambiente AmbienteDARE { get; set; }

        public bool GerarFinanceiro { get; set; }

        public int CodTipoDocumentoFinanceiro { get; set; }

        public int CodClienteFornecedorGIA { get; set; }

        public int CodPlanoContas { get; set; }

        public int CodCentrosCusto { get; set; }

        public int CodSubCentrosCusto { get; set; }

        public List<NotasCentrosCusto> NotasCentrosCusto { get; set; }

        public X509Certificate2 Certificado { get; set; }
    }
}
