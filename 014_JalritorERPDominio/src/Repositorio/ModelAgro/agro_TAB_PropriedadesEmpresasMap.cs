/*
 * Maps the entity to agro.TAB_PropriedadesEmpresas keyed on Cod; its required link to a property
 * through CodPropriedades is set up in the Propriedades map.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_PropriedadesEmpresasMap : EntityTypeConfiguration<agro_TAB_PropriedadesEmpresas>
    {
        public agro_TAB_PropriedadesEmpresasMap()
        {
            this.ToTable("TAB_PropriedadesEmpresas", "agro");
            this.HasKey(s => s.Cod);
        }
    }
}
