/*
 * Entity Framework mapping for TAB_ContratosModelos that sets its table and Cod key and makes the
 * entity the optional principal of contracts.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContratosModelosMap : EntityTypeConfiguration<TAB_ContratosModelos>
    {
        public TAB_ContratosModelosMap()
        {
            ToTable("TAB_ContratosModelos");
            HasKey(s => s.Cod);

            // Contracts may exist without a template, so CodContratosModelos is nullable. Deleting
            // a template does not cascade to its contracts.
            HasMany(e => e.TAB_Contratos).WithOptional(e => e.TAB_ContratosModelos)
                .HasForeignKey(e => e.CodContratosModelos).WillCascadeOnDelete(false);
        }
    }
}
