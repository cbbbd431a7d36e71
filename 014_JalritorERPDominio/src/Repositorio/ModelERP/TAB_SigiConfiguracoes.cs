/*
 * Entity Framework entity for the Sigi configuration of one company, naming the service order type
 * and the price type it uses. All three keys are required.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SigiConfiguracoes
	{
		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodOrdensServicosNewTipos { get; set; }
		public int CodProdutosPrecosTipos { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_OrdensServicosNewTipos TAB_OrdensServicosNewTipos { get; set; }
		public virtual TAB_ProdutosPrecosTipos TAB_ProdutosPrecosTipos { get; set; }
	}
}
