/*
 * Entity Framework entity for a packaging. The constructor starts its
 * TAB_ProcessoClassificacaoSementes set empty, and other partials add Descricao, Tipo and
 * Quantidade.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Embalagens
	{
		public TAB_Embalagens()
		{
			this.TAB_ProcessoClassificacaoSementes = new HashSet<TAB_ProcessoClassificacaoSementes>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ProcessoClassificacaoSementes> TAB_ProcessoClassificacaoSementes { get; set; }
	}
}
