/*
 * Holds the criteria for a payment guide search: company, nature of operation, date range, tax
 * type, situation, and client and invoice-number lists.
 */
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Entidades
{
    public class FiltrosPesquisaGuiaRecolhimento
    {
        public int CodEmpresas { get; set; }

        public int CodNaturezaOperacao { get; set; }

        public DateTime DataInicial { get; set; }

        public DateTime DataFinal { get; set; }

        public TipoICMS TipoTributo { get; set; }

		/// <summary>
		/// CodClientes and NumeroNota have no initializer and are null until set.
		/// </summary>
		public List<int> CodClientes { get; set; }

		public List<long> NumeroNota { get; set; }

		public EnumeradoGuiaRecolhimento.Situacao Situacao { get; set; }
	}
}
