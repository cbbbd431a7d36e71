/*
 * Maps TAB_OrdemCompraAcessoExterno with key Cod and makes it the required parent of
 * TAB_OrdemCompraPrecosExterno through CodOrdemCompraAcessoExterno, so every price row needs a
 * parent, and with cascade off those rows must go first.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_OrdemCompraAcessoExternoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdemCompraAcessoExterno>
	{
		public TAB_OrdemCompraAcessoExternoMap()
		{
			// Table & Column Mappings
			ToTable("TAB_OrdemCompraAcessoExterno");
			HasKey(x => x.Cod);

			// Relationship Mappings
			HasMany(e => e.TAB_OrdemCompraPrecosExterno).WithRequired(e => e.TAB_OrdemCompraAcessoExterno).HasForeignKey(e => e.CodOrdemCompraAcessoExterno).WillCascadeOnDelete(false);
		}
	}
}
