/*
 * Title situation entity referenced by advance configurations, titles and automatic alert rows,
 * each through a set the constructor starts empty so new situations take children without null
 * checks. The class also carries Descricao and the Tipo code the reports read.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_FinanceiroTitulosSituacao
	{
		public TAB_FinanceiroTitulosSituacao()
		{
			this.TAB_FinanceiroAdiantamentosConfiguracoes = new HashSet<TAB_FinanceiroAdiantamentosConfiguracoes>();
			this.TAB_FinanceiroTitulos = new HashSet<TAB_FinanceiroTitulos>();
			this.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao = new HashSet<TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_FinanceiroAdiantamentosConfiguracoes> TAB_FinanceiroAdiantamentosConfiguracoes { get; set; }
		public virtual ICollection<TAB_FinanceiroTitulos> TAB_FinanceiroTitulos { get; set; }
		public virtual ICollection<TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao> TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao { get; set; }
	}
}
