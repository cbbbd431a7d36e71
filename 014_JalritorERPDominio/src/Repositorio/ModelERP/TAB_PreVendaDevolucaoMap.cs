/*
 * Maps TAB_PreVendaDevolucao to its table with Cod as the key and links it to its
 * TAB_PreVendaDevolucaoItens children.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PreVendaDevolucaoMap : EntityTypeConfiguration<TAB_PreVendaDevolucao>
    {
        public TAB_PreVendaDevolucaoMap()
        {
            ToTable("TAB_PreVendaDevolucao");

            HasKey(s => s.Cod);

            // Each item must reference its parent through CodPreVendaDevolucao. With cascade off,
            // deleting a parent is not carried through to its items.
            HasMany(e => e.TAB_PreVendaDevolucaoItens)
                .WithRequired(e => e.TAB_PreVendaDevolucao)
                .HasForeignKey(e => e.CodPreVendaDevolucao)
                .WillCascadeOnDelete(false);
        }
    }
}
