/*
 * Maps the item entity to its table with Cod as the key. Its link to the owning filter or
 * parameter is configured in the owner's map.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GeradorRelatoriosFiltrosParametrosItensMap : EntityTypeConfiguration<TAB_GeradorRelatoriosFiltrosParametrosItens>
    {
        public TAB_GeradorRelatoriosFiltrosParametrosItensMap()
        {
            this.ToTable("TAB_GeradorRelatoriosFiltrosParametrosItens");
            this.HasKey(s => s.Cod);
        }
    }
}
