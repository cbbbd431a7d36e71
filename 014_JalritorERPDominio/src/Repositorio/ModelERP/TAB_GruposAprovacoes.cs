// Entity class written from its map (TAB_GruposAprovacoesMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public class TAB_GruposAprovacoes
	{
		public int? CodProdutosGrupos { get; set; }
		public int? CodUsuarios { get; set; }
		public int CodUsuariosAprovadores { get; set; }

		public virtual TAB_ProdutosGrupos TAB_ProdutosGrupos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
	}
}
