// Entity class written from its map (TAB_MensagensMap.cs) and its users.
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_Mensagens
	{
		public int Cod { get; set; }
		public int? CodUsuariosDestinatario { get; set; }
		public int CodUsuariosRemetente { get; set; }

		public virtual TAB_Usuarios TAB_Usuarios_Destinatario { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios_Remetente { get; set; }
	}
}
