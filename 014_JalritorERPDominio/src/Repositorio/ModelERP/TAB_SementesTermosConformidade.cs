/*
 * Entity Framework entity for a seed conformity term's keys (company, responsible technician,
 * creating user and product), with their navigations and the term's lots.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	public partial class TAB_SementesTermosConformidade
	{
		public TAB_SementesTermosConformidade()
		{
			// Lots start as an empty set, so a new term can take lots before it is saved.
			this.TAB_SementesTermosConformidadeLotes = new HashSet<TAB_SementesTermosConformidadeLotes>();
		}

		public int Cod { get; set; }
		public int CodEmpresas { get; set; }
		public int CodClientesTecnicoResponsavel { get; set; }
		public int CodUsuariosCriacao { get; set; }
		public int CodProdutos { get; set; }

		public virtual TAB_Clientes TAB_Clientes { get; set; }
		public virtual TAB_Empresas TAB_Empresas { get; set; }
		public virtual TAB_Produtos TAB_Produtos { get; set; }
		public virtual TAB_Usuarios TAB_Usuarios { get; set; }
		public virtual ICollection<TAB_SementesTermosConformidadeLotes> TAB_SementesTermosConformidadeLotes { get; set; }
	}
}
