/*
 * Maps TAB_ObjetosConfiguracaoCampos to its table, keyed on Cod, as parent of
 * TAB_EtiquetasLayoutsConfiguracoes rows linked through a nullable CodObjetosConfiguracaoCampos.
 * The link is optional and not cascaded, so deleting a field row leaves those rows in place.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_ObjetosConfiguracaoCamposMap

    internal class TAB_ObjetosConfiguracaoCamposMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ObjetosConfiguracaoCampos>
    {
        public TAB_ObjetosConfiguracaoCamposMap()
        {
            // Primary Key
            this.ToTable("TAB_ObjetosConfiguracaoCampos");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_EtiquetasLayoutsConfiguracoes).WithOptional(e => e.TAB_ObjetosConfiguracaoCampos).HasForeignKey(e => e.CodObjetosConfiguracaoCampos).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
