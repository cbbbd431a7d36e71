/*
 * Maps TAB_Rotas to its table with Cod as key and lets many TAB_Clientes rows point at one
 * TAB_Rotas row.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RotasMap : EntityTypeConfiguration<TAB_Rotas>
    {
        public TAB_RotasMap()
        {
            ToTable("TAB_Rotas");
            HasKey(s => s.Cod);

            // CodRotas is optional, and deleting a TAB_Rotas row does not delete its TAB_Clientes
            // rows.
            HasMany(e => e.TAB_Clientes).WithOptional(e => e.TAB_Rotas).HasForeignKey(e => e.CodRotas).WillCascadeOnDelete(false);
        }
    }
}
