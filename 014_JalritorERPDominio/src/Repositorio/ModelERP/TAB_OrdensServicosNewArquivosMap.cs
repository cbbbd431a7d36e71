/*
 * Maps TAB_OrdensServicosNewArquivos to the table of the same name with Cod as primary key;
 * nothing else is configured here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_OrdensServicosNewArquivosMap

    internal class TAB_OrdensServicosNewArquivosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdensServicosNewArquivos>
    {
        public TAB_OrdensServicosNewArquivosMap()
        {
            // Primary Key
            this.ToTable("TAB_OrdensServicosNewArquivos");
            this.HasKey(s => s.Cod);
            
        }
    }

    #endregion

}
