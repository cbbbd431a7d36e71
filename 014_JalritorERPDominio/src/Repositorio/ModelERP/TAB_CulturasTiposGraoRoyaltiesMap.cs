/*
 * Maps TAB_CulturasTiposGraoRoyalties to the table of the same name, with Cod as the primary key
 * and conventions for the other columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasTiposGraoRoyaltiesMap : EntityTypeConfiguration<TAB_CulturasTiposGraoRoyalties>
    {
        public TAB_CulturasTiposGraoRoyaltiesMap()
        {
            // table / schema mapping
            this.ToTable("TAB_CulturasTiposGraoRoyalties");
            this.HasKey(s => s.Cod);
        }
    }
}
