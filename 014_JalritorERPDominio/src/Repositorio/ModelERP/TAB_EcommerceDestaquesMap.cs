/*
 * Maps TAB_EcommerceDestaques to its table with key Cod and makes it the optional parent of
 * TAB_ProdutosECommerce rows through CodECommerceDestaquesPortal, with cascade delete off, so
 * referencing products must be cleared first.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EcommerceDestaquesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_EcommerceDestaques>
	{
		public TAB_EcommerceDestaquesMap()
		{
			// Table & Column Mappings
			ToTable("TAB_EcommerceDestaques");
			HasKey(s => s.Cod);

			// Relationship Mappings
			HasMany(x => x.TAB_ProdutosECommerce).WithOptional(x => x.TAB_EcommerceDestaques).HasForeignKey(x => x.CodECommerceDestaquesPortal).WillCascadeOnDelete(false);
		}
	}
}
