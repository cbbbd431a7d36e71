/*
 * Maps TAB_PedidosItensComponentes to its table, keyed on Cod, and stores Quantidade as a
 * high-precision numeric column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PedidosItensComponentesMap

    internal class TAB_PedidosItensComponentesMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_PedidosItensComponentes>
    {
        public TAB_PedidosItensComponentesMap()
        {
            // Primary Key
            this.ToTable("TAB_PedidosItensComponentes");
            this.HasKey(s => s.Cod);
            

            
            // numeric(23,10) keeps ten decimal places and thirteen whole digits.
            this.Property(e => e.Quantidade).HasPrecision(23, 10).HasColumnType("numeric");


        }
    }

    #endregion

}
