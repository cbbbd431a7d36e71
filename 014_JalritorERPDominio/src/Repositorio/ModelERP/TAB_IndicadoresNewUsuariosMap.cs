/*
 * Maps TAB_IndicadoresNewUsuarios to its table, with Cod as the key, and leaves every other column
 * and link to Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_IndicadoresNewUsuariosMap : EntityTypeConfiguration<TAB_IndicadoresNewUsuarios>
    {

        public TAB_IndicadoresNewUsuariosMap()
        {
            ToTable("TAB_IndicadoresNewUsuarios");
            HasKey(s => s.Cod);
        }

    }
}
