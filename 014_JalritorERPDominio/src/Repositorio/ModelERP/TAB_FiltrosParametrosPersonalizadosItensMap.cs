/*
 * Maps TAB_FiltrosParametrosPersonalizadosItens to its table with Cod as key. Its link to the
 * parent filter is configured from the parent's side.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FiltrosParametrosPersonalizadosItensMap : EntityTypeConfiguration<TAB_FiltrosParametrosPersonalizadosItens>
    {
        public TAB_FiltrosParametrosPersonalizadosItensMap()
        {
            ToTable("TAB_FiltrosParametrosPersonalizadosItens");
            this.HasKey(s => s.Cod);
        }
    }
}
