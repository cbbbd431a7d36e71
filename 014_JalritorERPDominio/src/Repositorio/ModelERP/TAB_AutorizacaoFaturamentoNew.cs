/*
 * Billing authorisation key and its TAB_ContratosGraosCPRBaixas rows, a collection the constructor
 * creates empty so additions to a new authorisation never meet null.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AutorizacaoFaturamentoNew
	{
		public TAB_AutorizacaoFaturamentoNew()
		{
			this.TAB_ContratosGraosCPRBaixas = new HashSet<TAB_ContratosGraosCPRBaixas>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_ContratosGraosCPRBaixas> TAB_ContratosGraosCPRBaixas { get; set; }
	}
}
