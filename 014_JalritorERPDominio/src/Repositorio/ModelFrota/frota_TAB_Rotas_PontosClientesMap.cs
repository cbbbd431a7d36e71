/*
 * Maps frota_TAB_Rotas_PontosClientes to frota.TAB_Rotas_PontosClientes keyed on Cod; its required
 * link to a route point is set in frota_TAB_Rotas_PontosMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_Rotas_PontosClientesMap : EntityTypeConfiguration<frota_TAB_Rotas_PontosClientes>
    {
        public frota_TAB_Rotas_PontosClientesMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_Rotas_PontosClientes", "frota");
        }
    }
}
