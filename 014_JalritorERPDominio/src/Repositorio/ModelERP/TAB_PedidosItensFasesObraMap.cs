/*
 * Maps TAB_PedidosItensFasesObra to the table of the same name, keyed by Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_PedidosItensFasesObraMap : EntityTypeConfiguration<TAB_PedidosItensFasesObra>
    {
        public TAB_PedidosItensFasesObraMap()
        {
            ToTable("TAB_PedidosItensFasesObra");
            HasKey(s => s.Cod);

            // numeric(23,10) leaves 13 digits before the point and 10 after, for example
            // 1234567890123.0123456789.
            Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("numeric");
        }
    }
}
