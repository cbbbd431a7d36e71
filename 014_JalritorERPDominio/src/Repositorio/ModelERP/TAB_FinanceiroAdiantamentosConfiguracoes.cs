/*
 * Advance configuration entity with rule validation: for an operation kind and an optional order
 * kind it names the payment form, days until due, two document types, the title situation, and an
 * optional cost centre and sub-centre. Validar hands the validation kind and context to the
 * EntidadeRN base before running its checks.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroAdiantamentosConfiguracoes : EntidadeRN
	{
		public int Cod { get; set; }
		public AdiantamentosTipoOperacao TipoOperacao { get; set; }
		public AdiantamentosTipoPedido? TipoPedido { get; set; }
		public int CodFormasPagamento { get; set; }
		public int DiasAteVencimento { get; set; }
		public int? CodSubCentrosCusto { get; set; }
		public int CodFinanceiroTipoDocumentos { get; set; }
		/// <summary>
		/// Second key into TAB_FinanceiroTipoDocumentos, paired with the
		/// TAB_FinanceiroTipoDocumentosFormaPagamento navigation; the document type entity keeps
		/// one collection for each of the two keys.
		/// </summary>
		public int CodFinanceiroTipoDocumentosFormaPagamento { get; set; }
		public int? CodCentrosCusto { get; set; }
		public int CodFinanceiroTitulosSituacao { get; set; }

		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_FinanceiroTipoDocumentos TAB_FinanceiroTipoDocumentos { get; set; }
		public virtual TAB_FinanceiroTipoDocumentos TAB_FinanceiroTipoDocumentosFormaPagamento { get; set; }
		public virtual TAB_FinanceiroTitulosSituacao TAB_FinanceiroTitulosSituacao { get; set; }
		public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Both fields are set before the base Validar runs, since the rule checks read the
			// operation kind and context from them.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
