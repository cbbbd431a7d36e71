/*
 * Maps TAB_ComexConfiguracoes to the table of the same name with Cod as its primary key; other
 * columns follow Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ComexConfiguracoesMap : EntityTypeConfiguration<TAB_ComexConfiguracoes>
    {
        public TAB_ComexConfiguracoesMap()
        {
            // table / schema mapping
            this.ToTable("TAB_ComexConfiguracoes");
            this.HasKey(s => s.Cod);
        }
    }
}
