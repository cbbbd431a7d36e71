/*
 * Entity Framework mapping for TAB_ConfiguradorEnvioMensagem that sets its table and Cod key. It
 * declares the entity as the principal side of two one-to-many relationships.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorEnvioMensagemMap : EntityTypeConfiguration<TAB_ConfiguradorEnvioMensagem>
    {
        public TAB_ConfiguradorEnvioMensagemMap()
        {
            ToTable("TAB_ConfiguradorEnvioMensagem");
            HasKey(s => s.Cod);

            // Every template row must point to a configurator through a non-nullable
            // CodConfiguradorEnvioMensagem. Deleting a configurator does not cascade to these
            // rows.
            this.HasMany(e => e.TAB_ConfiguradorEnvioMensagemDeParaTemplate)
                .WithRequired(e => e.TAB_ConfiguradorEnvioMensagem)
                .HasForeignKey(e => e.CodConfiguradorEnvioMensagem)
                .WillCascadeOnDelete(false);

            // Alerts may have no configurator, so their CodConfiguradorEnvioMensagem is nullable.
            // Deletes are not cascaded here either.
            this.HasMany(e => e.TAB_Alertas)
                .WithOptional(e => e.TAB_ConfiguradorEnvioMensagem)
                .HasForeignKey(e => e.CodConfiguradorEnvioMensagem)
                .WillCascadeOnDelete(false);
        }
    }
}
