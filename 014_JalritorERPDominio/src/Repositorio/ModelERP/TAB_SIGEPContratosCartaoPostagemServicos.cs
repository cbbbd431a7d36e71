/*
 * Maps a service allowed on a posting card; the card key is required. The objects sent with this
 * service are reachable through a collection that the constructor starts empty.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SIGEPContratosCartaoPostagemServicos
	{
		public TAB_SIGEPContratosCartaoPostagemServicos()
		{
			this.TAB_SIGEPObjetos = new HashSet<TAB_SIGEPObjetos>();
		}

		public int Cod { get; set; }
		public int CodSIGEPContratosCartaoPostagem { get; set; }

		public virtual TAB_SIGEPContratosCartaoPostagem TAB_SIGEPContratosCartaoPostagem { get; set; }
		public virtual ICollection<TAB_SIGEPObjetos> TAB_SIGEPObjetos { get; set; }
	}
}
