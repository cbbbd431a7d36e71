/*
 * Maps TAB_OrdensServicosNewTipos to its table, keyed on Cod, as parent of three required
 * one-to-many links. TAB_AurynConfiguracoesFotos uses CodOrdensServicosNewTiposFotos, while
 * TAB_AurynConfiguracoes and TAB_SigiConfiguracoes use CodOrdensServicosNewTipos.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_OrdensServicosNewTiposMap

    internal class TAB_OrdensServicosNewTiposMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdensServicosNewTipos>
    {
        public TAB_OrdensServicosNewTiposMap()
        {
            // Primary Key
            this.ToTable("TAB_OrdensServicosNewTipos");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_AurynConfiguracoesFotos).WithRequired(e => e.TAB_OrdensServicosNewTiposFotos).HasForeignKey(e => e.CodOrdensServicosNewTiposFotos).WillCascadeOnDelete(false);


            // Required means the foreign key cannot be null, and with cascade off a type still
            // referenced by configuration rows cannot be deleted until those rows are removed.
            this.HasMany(e => e.TAB_AurynConfiguracoes).WithRequired(e => e.TAB_OrdensServicosNewTipos).HasForeignKey(e => e.CodOrdensServicosNewTipos).WillCascadeOnDelete(false);


            // Same rule as the line above: a non-null key and no cascade.
            this.HasMany(e => e.TAB_SigiConfiguracoes).WithRequired(e => e.TAB_OrdensServicosNewTipos).HasForeignKey(e => e.CodOrdensServicosNewTipos).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
