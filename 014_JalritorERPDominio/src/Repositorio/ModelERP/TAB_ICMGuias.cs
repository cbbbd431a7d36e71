/*
 * Holds one company's guide with its adjustment and process data, the guide's XML and PDF as
 * bytes, and the notes linked through TAB_ICMGuiasDocumentos; Validar runs EntidadeRN's checks.
 */
using System;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_ICMGuias : EntidadeRN
	{
		public TAB_ICMGuias()
		{
			this.TAB_ICMGuiasDocumentos = new HashSet<TAB_ICMGuiasDocumentos>();
		}

		public decimal? ValorAjuste { get; set; }
		public string CodigoAjuste { get; set; }
		public string DescricaoComplementar { get; set; }
		public string DescricaoComplementar2 { get; set; }
		public string NumeroProcesso { get; set; }
		public string NumeroDocumentoArrecadacao { get; set; }
		public string DescricaoResumoProcesso { get; set; }
		/// <summary>
		/// Nullable, as is CodFinanceiroTitulos, so a guide can exist without a company or a title.
		/// </summary>
		public int? CodEmpresas { get; set; }
		public int Cod { get; set; }
		public int? CodFinanceiroTitulos { get; set; }
		/// <summary>
		/// Tipo uses the guide integration library's type, while Situacao and OrigemProcesso stay
		/// plain nullable ints.
		/// </summary>
		public Jalritor.Integracoes.GuiaRecolhimento.Enumerados.TipoICMS Tipo { get; set; }
		public DateTime? Data { get; set; }
		public int? OrigemProcesso { get; set; }
		public TipoAjusteApuracao TipoAjusteApuracao { get; set; }
		/// <summary>
		/// Both byte arrays hold whole documents in the row, so loading a guide loads them too
		/// unless the query projects other columns.
		/// </summary>
		public byte[] XMLConsultaGuia { get; set; }
		public byte[] PDFGuia { get; set; }
		public int? Situacao { get; set; }
		public string InformacoesComplementares { get; set; }
		public string EstadoRecolhimento { get; set; }
		public string Motivo { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_ICMGuiasDocumentos> TAB_ICMGuiasDocumentos { get; set; }

		/// <summary>
		/// Runs the entity's validation for the operation before the caller saves it.
		/// </summary>
		public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
		{
			// Stored first, so Validar() sees this call's operation and context.
			_tipoDeValidacao = tipoDeValidacao;
			_db = db;
			Validar();
		}
	}
}
