/*
 * Maps the sector entity to its table, keyed by Cod, with two required one-to-many links.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
	/// <summary>
	/// Entity Type Configuration for <see cref="TAB_Setores"/>.
	/// </summary>
	internal class TAB_SetoresMap : EntityTypeConfiguration<TAB_Setores>
	{
		public TAB_SetoresMap()
		{
			ToTable("TAB_Setores");
			HasKey(s => s.Cod);
// Both links require CodSetores, and with cascade off, deleting a sector that still has contracts
// or user links fails.
HasMany(e => e.TAB_Contratos).WithRequired(e => e.TAB_Setores).HasForeignKey(e => e.CodSetores).WillCascadeOnDelete(false);
HasMany(e => e.TAB_UsuariosSetores).WithRequired(e => e.TAB_Setores).HasForeignKey(e => e.CodSetores).WillCascadeOnDelete(false);
		}
	}
}
