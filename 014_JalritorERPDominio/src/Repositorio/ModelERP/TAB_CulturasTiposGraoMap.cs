/*
 * Maps TAB_CulturasTiposGrao to its table, keyed by Cod, and links each grain type to its
 * contracts.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasTiposGraoMap : EntityTypeConfiguration<TAB_CulturasTiposGrao>
    {
        public TAB_CulturasTiposGraoMap()
        {
            ToTable("TAB_CulturasTiposGrao");
            HasKey(s => new { s.Cod });
            
            
            // Contracts may exist without a grain type because CodCulturasTiposGrao is optional;
            // with cascade off, deleting a grain type does not delete its contracts.
            HasMany<TAB_ContratosGraosCPR>(e => e.TAB_ContratosGraosCPR).WithOptional(e => e.TAB_CulturasTiposGrao).HasForeignKey(e => e.CodCulturasTiposGrao).WillCascadeOnDelete(false);
        }
    }
}
