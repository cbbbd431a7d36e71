/*
 * Entity Framework mapping for TAB_IndicadoresNewDashboardsFiltros: binds it to the same-named
 * table with Cod as primary key and nothing else.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_IndicadoresNewDashboardsFiltrosMap : EntityTypeConfiguration<TAB_IndicadoresNewDashboardsFiltros>
    {
        public TAB_IndicadoresNewDashboardsFiltrosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_IndicadoresNewDashboardsFiltros");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
