// Entity class written from its map (Dominio.ModelERP.partial.RegrasEnvioDocumentos.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_RegrasEnvioDocumentosProdutos
	{
		public int Cod { get; set; }
		public int? CodRegrasEnvioDocumentos { get; set; }
		public int? CodProdutos { get; set; }

		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_RegrasEnvioDocumentos TAB_RegrasEnvioDocumentos { get; set; }
	}
}
