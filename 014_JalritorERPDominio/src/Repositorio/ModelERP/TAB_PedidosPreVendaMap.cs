namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    /// <summary>
    /// Maps pre-sale orders to their table, keyed by Cod.
    /// </summary>
    internal class TAB_PedidosPreVendaMap : EntityTypeConfiguration<TAB_PedidosPreVenda>
    {

        public TAB_PedidosPreVendaMap()
        {
            ToTable("TAB_PedidosPreVenda");

            HasKey(s => s.Cod);
        }
    }

}
