/*
 * Key and child collections of a pending Auryn order: its checklist object rows and its product
 * rows hang off it as one-to-many sets, and further columns are declared in the integration part.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_AurynPendencias
	{
		/// <summary>
		/// Both collections start as empty HashSets, so a caller can add children to a new pending
		/// order without a null check before EF fills them.
		/// </summary>
		public TAB_AurynPendencias()
		{
			this.TAB_AurynPendenciasCheckListObjetos = new HashSet<TAB_AurynPendenciasCheckListObjetos>();
			this.TAB_AurynPendenciasProdutos = new HashSet<TAB_AurynPendenciasProdutos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_AurynPendenciasCheckListObjetos> TAB_AurynPendenciasCheckListObjetos { get; set; }
		public virtual ICollection<TAB_AurynPendenciasProdutos> TAB_AurynPendenciasProdutos { get; set; }
	}
}
