/*
 * Maps TAB_OrdensServicosNewStatus to its table, keyed by Cod, and declares the four collections
 * that reference it, all with cascade delete off.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations.Schema;
using System.ComponentModel.DataAnnotations;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP  
{
internal class TAB_OrdensServicosNewStatusMap : EntityTypeConfiguration<TAB_OrdensServicosNewStatus>
{
    public TAB_OrdensServicosNewStatusMap()
    {
        // Primary Key
        this.ToTable("TAB_OrdensServicosNewStatus");
        this.HasKey(s => s.Cod);


                // Relationships        
        this.HasMany(e => e.TAB_AurynConfiguracoes)
            .WithOptional(e => e.TAB_OrdensServicosNewStatusFotos)
            .HasForeignKey(e => e.CodOrdensServicosNewStatusFotos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_OrdensServicosNewInteracoes)
            .WithOptional(e => e.TAB_OrdensServicosNewStatus)
            .HasForeignKey(e => e.CodOrdensServicosNewStatus)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.TAB_OrdensServicosNewProdutos)
            .WithOptional(e => e.TAB_OrdensServicosNewStatus)
            .HasForeignKey(e => e.CodOrdensServicosNewStatus)
            .WillCascadeOnDelete(false);

        // Unlike the three above, this relationship is required: each row must point at an
        // existing status.
        this.HasMany(e => e.TAB_UsuariosOrdensServicosNewStatus)
            .WithRequired(e => e.TAB_OrdensServicosNewStatus)
            .HasForeignKey(e => e.CodOrdensServicosNewStatus)
            .WillCascadeOnDelete(false);
    }
}
}
