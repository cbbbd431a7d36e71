/*
 * Entity Framework entity for a release password, with a required creating user and an optional
 * using user, each reached through its own navigation.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SenhasLiberacao
	{
		public int Cod { get; set; }
		public int CodUsuariosCriacao { get; set; }
		public int? CodUsuariosUtilizacao { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios_Criacao { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios_Utilizacao { get; set; }
	}
}
