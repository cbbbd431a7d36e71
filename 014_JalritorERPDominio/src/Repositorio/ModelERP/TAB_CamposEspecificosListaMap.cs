/*
 * Maps TAB_CamposEspecificosLista to its table with key Cod; its link to TAB_CamposEspecificos is
 * configured from the parent side in TAB_CamposEspecificosMap.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_CamposEspecificosListaMap : EntityTypeConfiguration<TAB_CamposEspecificosLista>
    {
        public TAB_CamposEspecificosListaMap()
        {
            this.ToTable("TAB_CamposEspecificosLista");
            // Primary Key
            this.HasKey(s => s.Cod);
        }
    }
}
