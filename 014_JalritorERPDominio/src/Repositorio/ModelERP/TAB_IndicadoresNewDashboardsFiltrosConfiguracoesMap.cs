/*
 * Entity Framework mapping that sets the table name for
 * TAB_IndicadoresNewDashboardsFiltrosConfiguracoes and declares Cod as its primary key; no column
 * settings follow.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_IndicadoresNewDashboardsFiltrosConfiguracoesMap : EntityTypeConfiguration<TAB_IndicadoresNewDashboardsFiltrosConfiguracoes>
    {
        public TAB_IndicadoresNewDashboardsFiltrosConfiguracoesMap()
        {

            //Nome da tabela
            this.ToTable("TAB_IndicadoresNewDashboardsFiltrosConfiguracoes");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
