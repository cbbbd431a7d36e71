/*
 * Maps TAB_OrdensServicosNewInteracoes to the table of the same name with Cod as primary key;
 * nothing else is configured here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_OrdensServicosNewInteracoesMap

    internal class TAB_OrdensServicosNewInteracoesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_OrdensServicosNewInteracoes>
    {
        public TAB_OrdensServicosNewInteracoesMap()
        {
            // Primary Key
            this.ToTable("TAB_OrdensServicosNewInteracoes");
            this.HasKey(s => s.Cod);
            
        }
    }

    #endregion

}
