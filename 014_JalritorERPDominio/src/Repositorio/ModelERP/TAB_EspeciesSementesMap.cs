/*
 * Maps TAB_EspeciesSementes to the table of the same name with Cod as primary key, and gives it
 * two one-to-many collections that point back at it through CodEspeciesSementes.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_EspeciesSementesMap : EntityTypeConfiguration<TAB_EspeciesSementes>
    {
        public TAB_EspeciesSementesMap()
        {
            ToTable("TAB_EspeciesSementes");
            HasKey(s => s.Cod);


            // WithOptional makes CodEspeciesSementes nullable on TAB_Culturas and
            // TAB_ProdutosGraos. With cascade off, deleting a TAB_EspeciesSementes row does not
            // delete those rows.
            HasMany(e => e.TAB_Culturas).WithOptional(e => e.TAB_EspeciesSementes).HasForeignKey(e => e.CodEspeciesSementes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_ProdutosGraos).WithOptional(e => e.TAB_EspeciesSementes).HasForeignKey(e => e.CodEspeciesSementes).WillCascadeOnDelete(false);
        }
    }
}
