/*
 * Entity row tied to one specific field from ModelERP through the required CodCamposEspecificos.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
	public partial class crm_TAB_AtividadesTiposCamposEspecificos
	{
		public int Cod { get; set; }
		public int CodCamposEspecificos { get; set; }

		public virtual Jalritor.ERP.Dominio.Repositorio.ModelERP.TAB_CamposEspecificos TAB_CamposEspecificos { get; set; }
	}
}
