/*
 * Maps the VIEW_PedidosItensPesos view as an entity keyed by CodPedidosItens, with PesoBruto and
 * PesoLiquido typed as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_PedidosItensPesosMap : EntityTypeConfiguration<VIEW_PedidosItensPesos>
    {
        #region Construtores

        public VIEW_PedidosItensPesosMap()
        {
            ToTable("VIEW_PedidosItensPesos");

            HasKey(s => new {s.CodPedidosItens});

            // Both weights are set to money (19,4), so values keep four decimal places.
            Property(s => s.PesoBruto).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.PesoLiquido).HasPrecision(19, 4).HasColumnType("money");
        }
        #endregion
    }
}
