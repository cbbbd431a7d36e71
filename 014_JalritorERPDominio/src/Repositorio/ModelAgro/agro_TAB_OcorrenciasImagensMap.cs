/*
 * Maps the entity to agro.TAB_OcorrenciasImagens with primary key Cod; no relationships or column
 * settings are configured here.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_OcorrenciasImagensMap : EntityTypeConfiguration<agro_TAB_OcorrenciasImagens>
    {
        public agro_TAB_OcorrenciasImagensMap()
        {
            this.ToTable("TAB_OcorrenciasImagens", "agro");
            this.HasKey(s => s.Cod);
        }
    }
}
