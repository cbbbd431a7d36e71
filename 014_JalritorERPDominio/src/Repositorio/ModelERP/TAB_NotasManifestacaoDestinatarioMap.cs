/*
 * Maps TAB_NotasManifestacaoDestinatario to the table of the same name with Cod as primary key; no
 * other column or relationship is configured here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_NotasManifestacaoDestinatarioMap

    internal class TAB_NotasManifestacaoDestinatarioMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_NotasManifestacaoDestinatario>
    {
        public TAB_NotasManifestacaoDestinatarioMap()
        {
            // Primary Key
            this.ToTable("TAB_NotasManifestacaoDestinatario");
            this.HasKey(s => s.Cod);
            
        }
    }

    #endregion

}
