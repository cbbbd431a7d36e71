/*
 * Maps the TAB_CulturasTiposUmidade entity to the table of the same name, with Cod as its key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasTiposUmidadeMap : EntityTypeConfiguration<TAB_CulturasTiposUmidade>
    {
        public TAB_CulturasTiposUmidadeMap()
        {
            ToTable("TAB_CulturasTiposUmidade");
            this.HasKey(s => s.Cod);
        }
    }
}
