/*
 * Carries the data of one transport document (CT-e) entered against a supplier: the parties; the
 * bases, rates and amounts for freight, ICMS and ISSQN; cost-centre and account codes; and the
 * due-date and payment settings for the resulting payable. It holds no logic. Every member is a
 * plain auto-property, and several have defaults that apply as soon as an instance is built.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Microsoft.AspNet.SignalR;
using System.IO.Compression;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EntradaFornecedor.Transportador.Entidade
{
    public class MV_ConhecimentoTransporte
    {
		public decimal AliquotaFrete { get; set; }

		public decimal AliquotaISSQN { get; set; }

		public decimal BaseCalculoFrete { get; set; }

		public decimal BaseCalculoISSQN { get; set; }

		public decimal BaseCalculoISSQNRetido { get; set; }

		public string CaminhoXMLCTe { get; set; }

		public int CodCentrosCusto { get; set; }

        public int CodSubCentrosCusto { get; set; }

        public int CodClientes { get; set; }

		public int CodClientesDestinatarioCTe { get; set; }

		public int CodClientesRemetenteCTe { get; set; }

		/// <summary>
		/// Only the expeditor and receiver party codes are nullable, so their absence shows as
		/// null. The other party codes read 0 when not set.
		/// </summary>
		public int? CodClientesExpedidorCTe { get; set; }

		public int? CodClientesRecebedorCTe { get; set; }

		public int CodClientesTransportador { get; set; }

		public int CodEmpresas { get; set; }

		public int CodEmpresasFrete { get; set; }

		public int CodFuncionariosFrete { get; set; }

		public int CodNaturezaOperacaoFrete { get; set; }

		public int CodNotasCTE { get; set; }

		public int CodPlanoContasFrete { get; set; }

		public int CodProdutoServicoTransporte { get; set; }

		public string DadosBancarios { get; set; }

		public int DiasVencimento { get; set; }

		public decimal ValorVencimentoFrete { get; set; }

		public string CFOPFrete { get; set; }

		public string CSTFrete { get; set; }

		public decimal Frete { get; set; }

		public decimal IsentasFrete { get; set; }

		public string ModeloFrete { get; set; }

		public string NFeIDTransportador { get; set; }

		public string NotaOrigemFrete { get; set; }

		public string NumeroDocumentoFrete { get; set; }

		public long NumeroNota { get; set; }

		public string Observacoes { get; set; }

		public decimal OutrasFrete { get; set; }

		public string SerieFrete { get; set; }

		public string UF { get; set; }

		public decimal ValorICMFrete { get; set; }

		public decimal ValorCargaFreteCTE { get; set; }

		public decimal ValorDeducoesBasePisCofins { get; set; }

		public decimal ValorISSQN { get; set; }

		public decimal ValorIsentasNaoTributadosISSQN { get; set; }

		public decimal ValorRetISSQN { get; set; }

		/// <summary>
		/// CodBancos and CodMeioPagamento start at 1, not 0. An instance built without setting them
		/// already refers to code 1.
		/// </summary>
		public int CodBancos { get; set; } = 1;

		public string MeioPagamentoVencimentoFrete { get; set; } = string.Empty;

		public int CodMeioPagamento { get; set; } = 1;

		/// <summary>
		/// Each DateTime default is read from DateTime.Now, in local time, when the instance is
		/// created. An unset date therefore holds the moment of construction rather than
		/// DateTime.MinValue, and the four dates may differ by a few ticks.
		/// </summary>
		public DateTime DataEmissaoFrete { get; set; } = DateTime.Now;

		public DateTime DataEmissaoOriginal { get; set; } = DateTime.Now;

		public DateTime DataEmissaoOriginalFrete { get; set; } = DateTime.Now;

		public DateTime DataVencimentoFrete { get; set; } = DateTime.Now;

		public TipoCTE TipoCte { get; set; }

        public int TipoFrete { get; set; }

        public int TipoRateio { get; set; }

        public OrigemLancamentoCte OrigemLancamentoCte { get; set; }

        /// <summary>
        /// Chaves and Erros start as empty lists, so code can add to them without a null check
        /// unless a setter replaces them with null.
        /// </summary>
        public List<string> Chaves { get; set; } = new List<string>();

        public List<string> Erros { get; set; } = new List<string>();

        /// <summary>
        /// dtVencimentoFretes has no initializer and stays null until assigned.
        /// </summary>
        public DataTable dtVencimentoFretes { get; set; }

        public bool MontaGridFormasPagamento { get; set; } = false;
	}
}
