/*
 * Entity Framework entity for a Sigi pending item, whose product rows start as an empty set on a
 * new instance.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SigiPendencias
	{
		public TAB_SigiPendencias()
		{
			this.TAB_SigiPendenciasProdutos = new HashSet<TAB_SigiPendenciasProdutos>();
		}

		public int Cod { get; set; }

		public virtual ICollection<TAB_SigiPendenciasProdutos> TAB_SigiPendenciasProdutos { get; set; }
	}
}
