// Entity class written from its map (TAB_FinanceiroAdiantamentosConfiguracoesMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroAdiantamentosConfiguracoes
	{
		public int Cod { get; set; }
		public int? CodSubCentrosCusto { get; set; }
		public int CodFinanceiroTipoDocumentos { get; set; }
		public int CodFinanceiroTipoDocumentosFormaPagamento { get; set; }
		public int? CodCentrosCusto { get; set; }
		public int CodFinanceiroTitulosSituacao { get; set; }

		public virtual TAB_CentrosCusto TAB_CentrosCusto { get; set; }
		public virtual TAB_FinanceiroTipoDocumentos TAB_FinanceiroTipoDocumentos { get; set; }
		public virtual TAB_FinanceiroTipoDocumentos TAB_FinanceiroTipoDocumentosFormaPagamento { get; set; }
		public virtual TAB_FinanceiroTitulosSituacao TAB_FinanceiroTitulosSituacao { get; set; }
		public virtual TAB_SubCentrosCusto TAB_SubCentrosCusto { get; set; }
	}
}
