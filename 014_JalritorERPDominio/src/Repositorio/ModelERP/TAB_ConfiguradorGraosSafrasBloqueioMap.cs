/*
 * Maps the TAB_ConfiguradorGraosSafrasBloqueio entity to the table of the same name, with Cod as
 * its primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ConfiguradorGraosSafrasBloqueioMap : EntityTypeConfiguration<TAB_ConfiguradorGraosSafrasBloqueio>
    {
        public TAB_ConfiguradorGraosSafrasBloqueioMap()
        {
            ToTable("TAB_ConfiguradorGraosSafrasBloqueio");
            this.HasKey(s => s.Cod);
        }
    }
}
