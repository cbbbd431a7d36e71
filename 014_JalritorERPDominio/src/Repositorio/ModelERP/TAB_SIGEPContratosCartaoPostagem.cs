/*
 * Maps a posting card under a SIGEP contract, optionally assigned to a user. Both the contract key
 * and the user key are nullable. The card owns the services it allows and is referenced by objects
 * and pre-listings through its collections.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SIGEPContratosCartaoPostagem
	{
		public TAB_SIGEPContratosCartaoPostagem()
		{
			// The three collections start empty, so children can be added to an unsaved card
			// without null checks.
			this.TAB_SIGEPContratosCartaoPostagemServicos = new HashSet<TAB_SIGEPContratosCartaoPostagemServicos>();
			this.TAB_SIGEPObjetos = new HashSet<TAB_SIGEPObjetos>();
			this.TAB_SIGEPPreListagemPostagem = new HashSet<TAB_SIGEPPreListagemPostagem>();
		}

		public int Cod { get; set; }
		public int? CodUsuarios { get; set; }
		public int? CodSIGEPContratos { get; set; }

		public virtual TAB_SIGEPContratos TAB_SIGEPContratos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_SIGEPContratosCartaoPostagemServicos> TAB_SIGEPContratosCartaoPostagemServicos { get; set; }
		public virtual ICollection<TAB_SIGEPObjetos> TAB_SIGEPObjetos { get; set; }
		public virtual ICollection<TAB_SIGEPPreListagemPostagem> TAB_SIGEPPreListagemPostagem { get; set; }
	}
}
