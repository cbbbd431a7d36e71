/*
 * Maps a SIGEP contract that belongs to one company. It owns its posting cards and can reach the
 * objects and pre-listings that reference it, each through its own collection.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SIGEPContratos
	{
		public TAB_SIGEPContratos()
		{
			// All three collections start empty, so a new contract can take children and
			// enumerating them never meets null.
			this.TAB_SIGEPContratosCartaoPostagem = new HashSet<TAB_SIGEPContratosCartaoPostagem>();
			this.TAB_SIGEPObjetos = new HashSet<TAB_SIGEPObjetos>();
			this.TAB_SIGEPPreListagemPostagem = new HashSet<TAB_SIGEPPreListagemPostagem>();
		}

		public int Cod { get; set; }
		public int CodEmpresas { get; set; }

		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual ICollection<TAB_SIGEPContratosCartaoPostagem> TAB_SIGEPContratosCartaoPostagem { get; set; }
		public virtual ICollection<TAB_SIGEPObjetos> TAB_SIGEPObjetos { get; set; }
		public virtual ICollection<TAB_SIGEPPreListagemPostagem> TAB_SIGEPPreListagemPostagem { get; set; }
	}
}
