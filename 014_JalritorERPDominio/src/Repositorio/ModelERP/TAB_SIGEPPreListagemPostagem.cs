/*
 * Maps a posting pre-listing for one company, contract and posting card, all of them required
 * keys. It groups the objects listed in it.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SIGEPPreListagemPostagem
	{
		public TAB_SIGEPPreListagemPostagem()
		{
			// Starts the object set empty, so objects can be attached to a new pre-listing without
			// a null check.
			this.TAB_SIGEPObjetos = new HashSet<TAB_SIGEPObjetos>();
		}

		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodSIGEPContratos { get; set; }
		public int CodSIGEPContratosCartaoPostagem { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_SIGEPContratos TAB_SIGEPContratos { get; set; }
		public virtual TAB_SIGEPContratosCartaoPostagem TAB_SIGEPContratosCartaoPostagem { get; set; }
		public virtual ICollection<TAB_SIGEPObjetos> TAB_SIGEPObjetos { get; set; }
	}
}
