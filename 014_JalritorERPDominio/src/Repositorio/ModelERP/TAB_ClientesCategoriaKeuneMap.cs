/*
 * Maps the TAB_ClientesCategoriaKeune entity to the table of the same name for Entity Framework,
 * with Cod as its primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesCategoriaKeuneMap : EntityTypeConfiguration<TAB_ClientesCategoriaKeune>
    {
        public TAB_ClientesCategoriaKeuneMap()
        {
            ToTable("TAB_ClientesCategoriaKeune");
            this.HasKey(s => s.Cod);
        }
    }
}
