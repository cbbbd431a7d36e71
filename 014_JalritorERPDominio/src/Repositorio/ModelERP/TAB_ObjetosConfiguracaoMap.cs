/*
 * Maps TAB_ObjetosConfiguracao to its table, keyed on Cod, as parent of four optional one-to-many
 * links: TAB_EtiquetasLayouts, TAB_ObjetosConfiguracaoCampos, TAB_ObjetosConfiguracaoCheckList and
 * TAB_Objetos. Each link uses a nullable CodObjetosConfiguracao, and none cascades on delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_ObjetosConfiguracaoMap

    internal class TAB_ObjetosConfiguracaoMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ObjetosConfiguracao>
    {
        public TAB_ObjetosConfiguracaoMap()
        {
            // Primary Key
            this.ToTable("TAB_ObjetosConfiguracao");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_EtiquetasLayouts).WithOptional(e => e.TAB_ObjetosConfiguracao).HasForeignKey(e => e.CodObjetosConfiguracao).WillCascadeOnDelete(false);


            // TAB_ObjetosConfiguracaoCampos is itself a parent in its own map, so a configuration,
            // its fields and their layout configurations form a chain with no cascade at any
            // level.
            this.HasMany(e => e.TAB_ObjetosConfiguracaoCampos).WithOptional(e => e.TAB_ObjetosConfiguracao).HasForeignKey(e => e.CodObjetosConfiguracao).WillCascadeOnDelete(false);


            // The check-list entries are likewise parents of four further collections, two of them
            // required. Removing a configuration therefore does not reach those rows.
            this.HasMany(e => e.TAB_ObjetosConfiguracaoCheckList).WithOptional(e => e.TAB_ObjetosConfiguracao).HasForeignKey(e => e.CodObjetosConfiguracao).WillCascadeOnDelete(false);


            this.HasMany(e => e.TAB_Objetos).WithOptional(e => e.TAB_ObjetosConfiguracao).HasForeignKey(e => e.CodObjetosConfiguracao).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
