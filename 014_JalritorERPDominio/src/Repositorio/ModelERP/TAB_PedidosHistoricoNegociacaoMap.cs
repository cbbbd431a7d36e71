/*
 * Entity Framework mapping that ties TAB_PedidosHistoricoNegociacao to its table with Cod as
 * primary key; no other configuration is made.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PedidosHistoricoNegociacaoMap : EntityTypeConfiguration<TAB_PedidosHistoricoNegociacao>
    {
        public TAB_PedidosHistoricoNegociacaoMap()
        {

            //Nome da tabela
            this.ToTable("TAB_PedidosHistoricoNegociacao");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
