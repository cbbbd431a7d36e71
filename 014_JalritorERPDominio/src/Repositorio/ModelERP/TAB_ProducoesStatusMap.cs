/*
 * Maps TAB_ProducoesStatus to its table keyed by Cod and links one status to many productions.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesStatusMap : EntityTypeConfiguration<TAB_ProducoesStatus>
    {
        public TAB_ProducoesStatusMap()
        {
            ToTable("TAB_ProducoesStatus");
            HasKey(s => s.Cod);
            
            // This is the other end of TAB_Producoes.CodProducoesStatus; that key may be null and
            // deleting a status does not cascade.
            HasMany(e => e.TAB_Producoes)
                        .WithOptional(e => e.TAB_ProducoesStatus)
                        .HasForeignKey(e => e.CodProducoesStatus)
                        .WillCascadeOnDelete(false);
                        
        }
    }
}
